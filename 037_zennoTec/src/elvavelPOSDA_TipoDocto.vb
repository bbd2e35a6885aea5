' Loads document-type settings from the database into DataSets and into the collections on the
' shared TipoDocumento object, and hands out new document numbers. The Load methods run a query
' for the company in TipoDocumento.Empresa, leave the result in ReturnDS, and return a
' one-character status. The Cargar methods take a DataSet with the columns those queries return
' and copy each row into an item of a TipoDocumento collection. Every query passes the Trans
' field, so it joins whatever transaction BeginTransaccion opened. With Option Compare Text, every
' = and <> on strings here ignores case.
Option Compare Text

Imports System.Data.SqlClient
Imports brimeMex.brimeMex
Imports welreLix


Imports System.Text

Public Class elvavelPOSDA_TipoDocto

    'Privadas
#Region " Variables Privadas "

    ''' <summary>
    ''' Is Nothing when no transaction is open. BeginTransaccion overwrites it without checking, and
    ''' Commit or Rollback set it back to Nothing. Each method hands it to sql.Open, so its queries
    ''' run inside the open transaction, if there is one.
    ''' </summary>
    Private Trans As SqlTransaction
    ''' <summary>
    ''' Does all value conversion in both directions: Vb2Sql formats a value for insertion into SQL
    ''' text, and Sql2Vb reads a column into a VB value. The second argument selects the conversion.
    ''' </summary>
    Private FuncDA As New ElvavelGeneral
    ''' <summary>
    ''' Status codes returned by the Load methods. '0' means the query ran but gave no rows, '1'
    ''' means it gave at least one row, and '2' means no DataSet came back.
    ''' </summary>
    Private ReturnVac As Char = CType("0", Char)
    Private ReturnOk As Char = CType("1", Char)
    Private ReturnErr As Char = CType("2", Char)
    Private sql As VSQL

#End Region
    ''' <summary>
    ''' Must be assigned before any call. Every method reads ConexionGL and Empresa from it, and the
    ''' Cargar methods and GetCorrelativo read and write its collections and CorrelativoNuevo.
    ''' </summary>
    Public TipoDocumento As ITipoDocumento
    ''' <summary>
    ''' Holds the row currently being filled by CargarColeccionParamTipoDoctos. It is cleared after
    ''' each row.
    ''' </summary>
    Public TipoDocumentoP As ITipoDocumento
    Public TipoDocumentoP2 As ITipoDocumento
    ''' <summary>
    ''' Holds the formula currently being filled by CargarColeccionParamFormulas.
    ''' </summary>
    Public TipoDocumentoF As ITipoDocumentoFormula
    ''' <summary>
    ''' Holds the location currently being filled by CargarColeccionUbicacionesBodega.
    ''' </summary>
    Public Ubicaciones As IUbicacionesBodega
    ''' <summary>
    ''' Holds the result of the last Load call. An empty DataSet is kept as well, and it is Nothing
    ''' only when the status is '2'.
    ''' </summary>
    Public ReturnDS As DataSet
    Public FuncGeneral As New ElvavelGeneral

    ''' <summary>
    ''' Requires an open connection, because SqlConnection.BeginTransaction throws on a closed one.
    ''' Queries that run after this call use the new transaction through Trans.
    ''' </summary>
    Public Sub BeginTransaccion(ByVal conexion As SqlClient.SqlConnection)
        Trans = conexion.BeginTransaction()
    End Sub

    Public Sub CommitTransaccion()
        ' Clearing Trans afterwards makes later queries run outside any transaction. Calling this
        ' with no open transaction fails on the Nothing reference.
        Trans.Commit()
        Trans = Nothing
    End Sub

    Public Sub RollbackTransaccion()
        ' Like CommitTransaccion, this needs an open transaction and leaves Trans as Nothing.
        Trans.Rollback()
        Trans = Nothing
    End Sub

    ''' <summary>
    ''' Lists every document type of the company along with the security settings that apply to the
    ''' given user. The result has the Seg columns that CargarColeccionParamTipoDoctos reads.
    ''' </summary>
    Public Function LoadTipoDocumentos(ByVal usuario As String) As Char
        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ' s1 is the user's own security row and s2 is the '*' row that applies to everyone.
        ' COALESCE takes the user's value when it exists and falls back to the '*' row. The *=
        ' operator is SQL Server's legacy outer join, so document types with no security row still
        ' appear, with null Seg columns.
        ListadoSQL = "SELECT coalesce(s1.usr, s2.usr) SegUsr, " & _
           " coalesce(s1.permisos, s2.permisos) SegPermisos, " & _
           " coalesce(s1.parametro, s2.parametro) SegParametro, t.* " & _
           "FROM TipoDocumento t, tipodocumentoseg s1, tipodocumentoseg s2 WHERE t.Empresa = '$Empresa$' " & _
           "and t.empresa *= s1.empresa and t.tipodocto *= s1.tipodocto and '$USR$'= s1.usr " & _
           "and t.empresa *= s2.empresa and t.tipodocto *= s2.tipodocto and '*'    = s2.usr " & _
           "ORDER BY t.TipoDocto "

        ' Both values go through Vb2Sql before they are placed inside the quoted literals.
        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$USR$", FuncDA.Vb2Sql(usuario, 8))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        ' Rows give '1'. An empty table gives '0', with the empty DataSet still stored in
        ' ReturnDS. A Nothing result gives '2', with ReturnDS cleared. The other Load methods
        ' below use the same mapping.
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Returns True only when origen is a purchasing ('compras') type with proveedor 'N' and
    ''' destino is a purchasing type with proveedor 'S', both in the current company. For example,
    ''' if origen has proveedor 'N' and destino has proveedor 'S', the result is True. If destino's
    ''' proveedor is 'N', the result is False.
    ''' </summary>
    Public Function RevisaTDProv(ByVal origen As String, ByVal destino As String) As Boolean

        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim origenValido As Boolean
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ListadoSQL = "SELECT count(*) cont " & _
           " from tipodocumento WHERE Empresa = '$Empresa$' and sistema='compras' and proveedor='N' and tipodocto='$TD$' "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ' Single quotes are doubled so the value stays inside its literal. For example, O'X
        ' becomes O''X.
        ListadoSQL = Replace(ListadoSQL, "$TD$", Replace(origen, "'", "''"))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) AndAlso Listado.Tables(0).Rows.Count > 0 Then
            ' COUNT(*) without GROUP BY always returns one row, so the test really checks whether
            ' the count is above zero.
            If Listado.Tables(0).Rows(0)(0) > 0 Then
                origenValido = True
            End If
        End If
        ' When the origin fails the check, the method returns at once and the second query is
        ' never sent.
        If origenValido = False Then
            Return False
        End If
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ListadoSQL = "SELECT count(*) cont " & _
           " from tipodocumento WHERE Empresa = '$Empresa$' and sistema='compras' and proveedor='S' and tipodocto='$TD$' "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$TD$", Replace(destino, "'", "''"))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) AndAlso Listado.Tables(0).Rows.Count > 0 Then
            If Listado.Tables(0).Rows(0)(0) > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs the stored procedure SP_GenDocLp_DD with the company, origin, destination, correlative
    ''' and date, all passed as quoted text. It returns the first result table, or Nothing when no
    ''' DataSet or no table comes back.
    ''' </summary>
    Public Function Ejecuta_GenDocLpDD(ByVal origen As String, ByVal destino As String, ByVal sCorr As String, ByVal fecha As DateTime) As DataTable
        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim dtTabla As DataTable
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ListadoSQL = " Exec SP_GenDocLp_DD '$Empresa$', '$Origen$', '$Destino$', '$Corr$', '$Fec$' "
        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$Origen$", Replace(origen, "'", "''"))
        ListadoSQL = Replace(ListadoSQL, "$Destino$", Replace(destino, "'", "''"))
        ListadoSQL = Replace(ListadoSQL, "$Corr$", Replace(sCorr, "'", "''"))
        ' The date is written as two-digit day, two-digit month and four-digit year, separated by
        ' dashes.
        ListadoSQL = Replace(ListadoSQL, "$Fec$", fecha.ToString("dd-MM-yyyy"))

        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        dtTabla = Nothing
        If Listado IsNot Nothing AndAlso Listado.Tables.Count > 0 Then
            dtTabla = Listado.Tables(0)
        End If
        Return dtTabla
    End Function
    ''' <summary>
    ''' Returns the same columns as LoadTipoDocumentos, but it uses ANSI LEFT JOINs and lets the
    ''' caller filter by system.
    ''' </summary>
    Public Function LoadTipoDocumentosSistema(ByVal usuario As String, ByVal Sistema As String) As Char
        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ListadoSQL = "SELECT coalesce(s1.usr, s2.usr) SegUsr, " & _
           " coalesce(s1.permisos, s2.permisos) SegPermisos, " & _
           " coalesce(s1.parametro, s2.parametro) SegParametro, t.* " & _
           " FROM TipoDocumento t left join tipodocumentoseg s1 " & _
           " on t.empresa = s1.empresa and t.tipodocto = s1.tipodocto and '$USR$'= s1.usr" & _
           " left join tipodocumentoseg s2 " & _
           " on t.empresa = s2.empresa and t.tipodocto = s2.tipodocto and '*'    = s2.usr" & _
           " WHERE t.Empresa = '$Empresa$' $SISTEMA$ " & _
           " ORDER BY t.TipoDocto "
        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$USR$", FuncDA.Vb2Sql(usuario, 8))
        If Sistema <> "" And Sistema <> "(TODOS)" Then
            ListadoSQL = Replace(ListadoSQL, "$SISTEMA$", "and t.Sistema='" & Replace(Sistema, "'", "''") & "'")
        Else
            ListadoSQL = Replace(ListadoSQL, "$SISTEMA$", " and t.Sistema<>'produccion'")
        End If
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    'Tipos de documento posterior
    Public Function LoadTipoDoctosPosterior(ByVal TipoDoctoActual As String, ByVal usuario As String) As Char

        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ' Returns only the tipodoctodestino column. It lists the types that TipoDocumentoRel marks
        ' as coming after the given origin, keeping only those with AsignaNumero 'S' and a system
        ' other than 'produccion'. A relation whose origin is '*' is never returned.
        ListadoSQL = "select tipodoctodestino from TipoDocumentoRel R, TipoDocumento T " & _
                     "where R.empresa='$Empresa$' and R.TipoDoctoOrigen='$TipoDoctoOrigen$'  and R.TipoDoctoOrigen<>'*' and" & _
                     " T.Empresa='$Empresa$' and T.tipodocto=R.TipoDoctoDestino and" & _
                     " T.AsignaNumero='S'  and T.Sistema<>'produccion' "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$TipoDoctoOrigen$", FuncDA.Vb2Sql(TipoDoctoActual, 8))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function

    Public Function LoadTipoDocumentosPrevios() As Char

        Dim sql As New VSQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ' Returns every relation row of the company, ordered by origin and then by destination.
        ListadoSQL = " SELECT *  FROM TipoDocumentoRel " & _
        " WHERE Empresa = '$Empresa$'   ORDER BY TipoDoctoOrigen, TipoDoctoDestino "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function

    Public Function LoadTipoDocumentos2(ByVal TipoDocumentoX As ITipoDocumento, ByVal TipoDocumentoX2 As ITipoDocumento) As Char

        Dim sql As New SQL
        Dim dr As SqlDataReader
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim Listado As DataSet
        Listado = New DataSet

        Dim tFactor(20) As Integer
        Dim i As Integer
        Dim FinRecord As Boolean = False


        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ListadoSQL = " select * from  TipoDocumento" & _
            " where empresa=@empresa "
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        sql.AddParameter("@empresa", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))

        dr = sql.ExecuteSql()

        ' FinRecord becomes True only after the reader moves past the last row. So '1' means at
        ' least one row was loaded, and an empty result returns '0'.
        If dr.Read = True Then
            Do
                With TipoDocumentoX
                    .TipoDocto = FuncDA.Sql2Vb(dr("Tipodocto").ToString, 8)
                    .Clase = FuncDA.Sql2Vb(dr("Clase"), 8)
                    .sistema = FuncDA.Sql2Vb(dr("Sistema"), 8)
                    .FactorMonto = FuncDA.Sql2Vb(dr("FactorMonto"), 20)
                    .FactorInventario = FuncDA.Sql2Vb(dr("FactorInventario"), 20)
                    .FactorInvProyectado = FuncDA.Sql2Vb(dr("FactorInvProyectado"), 20)
                    .FactorMontoProyectado = FuncDA.Sql2Vb(dr("FactorMontoProyectado"), 20)
                    .Referencia = FuncDA.Sql2Vb(dr("Referencia"), 8)
                    .Valorizado = FuncDA.Sql2Vb(dr("Valorizado"), 11)
                    .CalculoCosto = FuncDA.Sql2Vb(dr("CalculoCosto"), 8)
                    .OrigenCosto = FuncDA.Sql2Vb(dr("OrigenCosto"), 8)
                    .ImptoIncluido = FuncDA.Sql2Vb(dr("ImptoIncluido"), 11)
                    .Emision = FuncDA.Sql2Vb(dr("Emision"), 11)
                    .ValidaCredito = FuncDA.Sql2Vb(dr("ValidaCredito"), 11)
                    .Aprobacion = FuncDA.Sql2Vb(dr("Aprobacion"), 11)
                    .Tipopago = FuncDA.Sql2Vb(dr("CondPago"), 8)
                    .Cliente = FuncDA.Sql2Vb(dr("Cliente"), 11)
                    .Bodega = FuncDA.Sql2Vb(dr("Bodega"), 11)
                    .CodLocal = FuncDA.Sql2Vb(dr("Local"), 11)
                    .Vendedor = FuncDA.Sql2Vb(dr("Vendedor"), 11)
                    .FechaVcto = FuncDA.Sql2Vb(dr("FechaVcto"), 11)
                    .ListaPrecio = FuncDA.Sql2Vb(dr("ListaPrecio"), 11)
                    .ProdSerie = FuncDA.Sql2Vb(dr("ProdSerie"), 11)
                    .ProdLote = FuncDA.Sql2Vb(dr("ProdLote"), 11)
                    .ProdBodega = FuncDA.Sql2Vb(dr("ProdBodega"), 11)
                    .AsignaNumero = FuncDA.Sql2Vb(dr("AsignaNumero"), 11)
                    .LargoSerie = FuncDA.Sql2Vb(dr("LargoSerie"), 20)
                    .LargoNumero = FuncDA.Sql2Vb(dr("LargoNumero"), 20)
                    .SerieDocto = FuncDA.Sql2Vb(dr("Seriedocto"), 8)
                    .DoctoPropio = FuncDA.Sql2Vb(dr("DoctoPropio"), 11)
                    .TipoCtaCte = FuncDA.Sql2Vb(dr("TipoCtaCte"), 8)
                    .IsFiscal = FuncDA.Sql2Vb(dr("DoctoFiscal"), 11)
                    .Ubicacion = FuncDA.Sql2Vb(dr("Ubicacion"), 11)
                    .GlosaDocto = FuncDA.Sql2Vb(dr("GlosaDocto"), 8)
                    .KVirtual = FuncDA.Sql2Vb(dr("KitVirtual"), 11)
                    .Recalcular = FuncDA.Sql2Vb(dr("Recalcular"), 11)
                    ' ReDim allocates a fresh zeroed array for each row, so each object's Factor
                    ' is a separate array. Factor is assigned only when ImptoIncluido is set;
                    ' otherwise the object keeps its own value.
                    ReDim tFactor(20)
                    If .ImptoIncluido Then
                        For i = 1 To 20
                            ' Format with an empty pattern gives plain digits, so the columns read
                            ' are Factor1 to Factor20. Slot 0 stays unused.
                            tFactor(i) = FuncDA.Sql2Vb(dr("Factor" & Format(i, "")), 20)
                        Next
                        .Factor = tFactor
                    End If
                End With
                TipoDocumento.DBTipoDoctos.Add(TipoDocumentoX, TipoDocumentoX.TipoDocto)

                ' Rotates the objects. The one just added stays in the collection, the caller's
                ' spare becomes the next row's target, and a new instance of the same type becomes
                ' the spare. Without this, every key would point to one object.
                TipoDocumentoX = TipoDocumentoX2
                TipoDocumentoX2 = Activator.CreateInstance(TipoDocumentoX2.GetType())

                If dr.Read = False Then
                    FinRecord = True
                End If
            Loop Until FinRecord = True
        End If

        dr.Close()
        If FinRecord Then Return ReturnOk
        Return ReturnVac

    End Function

    Public Function LoadFormulas(ByVal TipoDocto As String) As Char
        Dim sql As New SQL
        Dim Listado As DataSet
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Listado = New DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        ' Returns the company's formula rows for one document type, ordered by Orden.
        ' CargarColeccionParamFormulas reads these rows in that order.
        ListadoSQL = " select * from  TipoDocumentoFormula" & _
                " where empresa='$Empresa$' and tipodocto = '$Tipodocto$'" & _
                " ORDER BY Orden "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$TipoDocto$", FuncDA.Vb2Sql(TipoDocto, 8))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If


    End Function

    ''' <summary>
    ''' Loads warehouse location rows from one of two sources, chosen by paramXBodega, and reports
    ''' the usual status.
    ''' </summary>
    Public Function LoadUbicacionesBodega(ByVal paramXBodega As Boolean, ByVal TipoDoctoUB As String) As Char
        Dim sql As New SQL
        Dim dr As SqlDataReader
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim Listado As DataSet
        Listado = New DataSet

        Dim tFactor(20) As Integer
        Dim i As Integer
        Dim FinRecord As Boolean = False


        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        Mystring.Remove(0, Mystring.Length)
        If paramXBodega = False Then
            ' Takes the detail lines with Secuencia above 0 from documents whose type has class
            ' 'Ubicaciones (i)'. GROUP BY over every selected column removes exact duplicates, and
            ' the rows are ordered by correlativo and then producto.
            ListadoSQL = " SELECT d.bodega,d.correlativo,d.tipodocto, d.producto,d.ubicacion,d.secuencia " & _
                            " FROM  documentod d, " & _
                            " (Select d.empresa, d.Tipodocto, d.correlativo " & _
                            " From documento d, tipodocumento td " & _
                            " WHERE td.Empresa = '$Empresa$' and td.clase = 'Ubicaciones (i)' and " & _
                            " d.empresa = td.empresa and d.tipodocto = td.tipodocto " & _
                            " ) x " & _
                            " Where d.Empresa = X.Empresa" & _
                            " And d.TipoDocto = X.TipoDocto" & _
                            " And d.Correlativo = x.Correlativo " & _
                            " And d.Secuencia > 0 " & _
                            " Group by d.bodega,d.correlativo,d.tipodocto, d.producto,d.ubicacion, d.secuencia " & _
                            " ORDER BY d.correlativo, d.producto "

        Else
            ' Takes the prodbodegas rows that have a non-empty ubicacion, and adds the caller's
            ' type as TipoDocto and a constant '999' as Correlativo, so these rows also have the
            ' TipoDocto and Correlativo columns of the other branch.
            ListadoSQL = " Select *, '$TipoDoctoX$' as TipoDocto, '999' as Correlativo from prodbodegas where empresa = '$Empresa$' and coalesce(ubicacion ,'') <> ''"
        End If
        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ' Only the prodbodegas query contains this placeholder. For the other query the Replace
        ' changes nothing.
        ListadoSQL = Replace(ListadoSQL, "$TipoDoctoX$", Replace(TipoDoctoUB, "'", "''"))
        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado = sql.GetDataSet()
        If Not IsNothing(Listado) Then
            If Listado.Tables(0).Rows.Count > 0 Then
                ReturnDS = Listado
                Return ReturnOk
            Else
                ReturnDS = Listado
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Looks up a type of class 'Devolucion (v)' whose TipoDoctoAsociado is the given type, and
    ''' returns its code and class through the ByRef arguments. Only the first matching row is read.
    ''' When nothing matches, both outputs become "". When no reader comes back, the outputs are
    ''' left as they were.
    ''' </summary>
    Public Sub DoctoPrevioAsociadoIF(ByVal tipodocto As String, ByRef TipoDoctoPrevio As String, ByRef ClaseDoctoPrevio As String)
        Dim sql As New VSQL
        Dim dr As SqlDataReader
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim Listado1 As String = ""
        Dim Listado2 As String = ""

        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()

        Mystring.Remove(0, Mystring.Length)

        ListadoSQL = " select TipoDocto , clase from tipodocumento" & _
        " where empresa = '$EMPRESA$' and tipodoctoasociado = '$TIPODOCTO$' and clase = 'Devolucion (v)' "

        ListadoSQL = Replace(ListadoSQL, "$Empresa$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
        ListadoSQL = Replace(ListadoSQL, "$TIPODOCTO$", FuncDA.Vb2Sql(tipodocto, 8))

        Mystring.Append(ListadoSQL)
        sql.tSql = Mystring.ToString
        Listado1 = ""
        Listado2 = ""

        dr = sql.ExecuteSql

        If Not IsNothing(dr) Then
            If dr.Read Then
                Listado1 = FuncDA.Sql2Vb(dr("TipoDocto"), 8)
                Listado2 = FuncDA.Sql2Vb(dr("Clase"), 8)
                dr.Close()
            Else
                dr.Close()
            End If
        Else
            Exit Sub
        End If
        TipoDoctoPrevio = Listado1
        ClaseDoctoPrevio = Listado2

    End Sub
    ''' <summary>
    ''' Fills formulas in place. For row i it takes the i-th existing item of
    ''' TipoDocumento.Formulas, overwrites its fields, and adds the same object again at the end,
    ''' keyed by Nombre. The collection must already hold at least as many items as there are rows.
    ''' Because new entries go to the end, Item(i) still points at the original positions. Names
    ''' must be unique, or Add throws.
    ''' </summary>
    Public Sub CargarColeccionParamFormulas(ByVal ds As DataSet, ByVal Rescataformulas As Boolean, ByVal ModifPrecio As Boolean, ByRef ImptosCalculate As Boolean)
        Dim rf As DataRow
        Dim DatosP As DataTable
        Dim i As Integer
        Dim idxform As Integer = 0
        Dim tFactor(20) As Integer

        DatosP = ds.Tables(0)
        i = 1
        For Each rf In DatosP.Rows

            ' For example, with items x1 and x2 and rows A and B, the collection grows to x1, x2,
            ' x1(A), x2(B). The removal loop after the rows then leaves x1(A) and x2(B), each with
            ' its key.
            TipoDocumentoF = TipoDocumento.Formulas.Item(i)

            With TipoDocumentoF
                .Nombre = FuncDA.Sql2Vb(rf("Nombre").ToString, 8)
                .Orden = FuncDA.Sql2Vb(rf("Orden").ToString, 20)
                .Visible = FuncDA.Sql2Vb(rf("Visible").ToString, 20)
                .PorcentajeFormula = FuncDA.Sql2Vb(rf("Porcentaje").ToString, 5)
                .Expresion = FuncDA.Sql2Vb(rf("Expresion").ToString, 8)
                .Titulo = FuncDA.Sql2Vb(rf("Titulo").ToString, 8)
                .FechaInicio = FuncDA.Sql2Vb(rf("FechaInicio").ToString, 7)
                .FechaFin = FuncDA.Sql2Vb(rf("FechaFin").ToString, 7)
                .Cuenta = FuncDA.Sql2Vb(rf("Cuenta").ToString, 8)
                .Factor = FuncDA.Sql2Vb(rf("Factor").ToString, 20)
                .Validacion = FuncDA.Sql2Vb(rf("Validacion").ToString, 8)
                .ValidacionMsg = FuncDA.Sql2Vb(rf("ValidacionMsg").ToString, 8)
                .Prorrateo = FuncDA.Sql2Vb(rf("Prorrateo").ToString, 20)
                .Tipo = FuncDA.Sql2Vb(rf("Tipo").ToString, 8)
                .Distrib = FuncDA.Sql2Vb(rf("DistDescGlobal"), 3)
                ' The first = assigns and the second compares. When formulas are rescued, the
                ' percentage is editable if Porcentaje is 0; otherwise Visible must also be 2. For
                ' example, Visible 1 with Porcentaje 0 is editable only when Rescataformulas is
                ' True.
                If Rescataformulas = True Then
                    .PorcentajeEditable = .PorcentajeFormula = 0
                Else
                    .PorcentajeEditable = ((.Visible = 2) And (.PorcentajeFormula = 0))
                End If
                ' Editable is set only for formulas with no expression. DevolucionIva and
                ' Devolucion are locked, and the name comparison ignores case. Formulas with an
                ' expression keep the Editable value the object already had.
                If .Expresion = "" Then
                    If (.Nombre = "DevolucionIva" Or .Nombre = "Devolucion") Then
                        .Editable = False
                    Else
                        .Editable = True
                    End If
                End If

                ' Visible formulas are numbered 1, 2, 3 and so on in row order, while hidden ones
                ' keep their previous IdxForm. For example, Visible values 1, 0 and 2 give IdxForm
                ' 1, unchanged, and 2.
                If .Visible > 0 Then
                    idxform = idxform + 1
                    .IdxForm = idxform
                End If


                ' A Prorrateo from 100 to 120 turns on the caller's ImptosCalculate and is kept.
                ' This code only ever sets that flag to True, so the caller's starting value
                ' matters. Outside that range, values below -1 or above 20 become 0. For example,
                ' 105 is kept, 50 becomes 0, -1 is kept and 21 becomes 0.
                If .Prorrateo >= 100 And .Prorrateo <= 120 Then
                    ImptosCalculate = True
                Else
                    If .Prorrateo < -1 Or .Prorrateo > 20 Then
                        .Prorrateo = 0
                    End If
                End If
                ' EditableP and PorcentajeEditableP record the values before the price restriction
                ' below is applied. With ModifPrecio False, type "D" formulas are then locked. For
                ' example, a type "D" formula with Editable True ends with EditableP True and
                ' Editable False.
                If .Editable Then
                    .EditableP = True
                Else
                    .EditableP = False
                End If

                If .Editable = True And .Tipo = "D" And ModifPrecio = False Then
                    .Editable = False
                End If
                If .PorcentajeEditable Then
                    .PorcentajeEditableP = True
                Else
                    .PorcentajeEditableP = False
                End If

                If .PorcentajeEditable = True And .Tipo = "D" And ModifPrecio = False Then
                    .PorcentajeEditable = False
                End If
            End With
            TipoDocumento.Formulas.Add(TipoDocumentoF, TipoDocumentoF.Nombre)
            i = i + 1
        Next
        ' This sets the type's own ImptosCalculate property, which is separate from the ByRef
        ' argument set in the loop.
        If TipoDocumento.ImptoIncluido Then
            TipoDocumento.ImptosCalculate = True
        End If
        ' Removing position 1 once per row drops the original front items. Only the objects
        ' re-added under their keys remain.
        For i = 1 To DatosP.Rows.Count
            TipoDocumento.Formulas.Remove(1)
        Next

    End Sub
    ''' <summary>
    ''' Same fill, re-add and remove scheme for UbicacionesBodega. The key is
    ''' Tipodocto/Correlativo/Bodega/ProdBodega, for example "TR/999/B1/P7" for a row from
    ''' prodbodegas. Ubicacion and Secuencia are not part of the key, so of rows that differ only in
    ''' those fields the first is kept.
    ''' </summary>
    Public Sub CargarColeccionUbicacionesBodega(ByVal ds As DataSet)
        Dim rf As DataRow
        Dim DatosP As DataTable
        Dim i As Integer
        Dim key As String
        ' Works like the formula loader. Each row overwrites the i-th existing item, which is
        ' re-added under its key, and the front N positions are removed at the end.
        DatosP = ds.Tables(0)
        i = 1
        For Each rf In DatosP.Rows

            Ubicaciones = TipoDocumento.UbicacionesBodega.Item(i)

            With Ubicaciones
                .Bodega = FuncDA.Sql2Vb(rf("bodega").ToString, 8)
                .Correlativo = FuncDA.Sql2Vb(rf("correlativo").ToString, 5)
                .Tipodocto = FuncDA.Sql2Vb(rf("Tipodocto"), 8)
                .ProdBodega = FuncDA.Sql2Vb(rf("Producto"), 8)
                .Ubicacion = FuncDA.Sql2Vb(rf("Ubicacion"), 8)

                key = .Tipodocto & "/" & .Correlativo & "/" & .Bodega & "/" & .ProdBodega
            End With
            ' VB Collection keys ignore case, so keys that differ only in case count as
            ' duplicates. A skipped row adds nothing, but it still counts toward the N positions
            ' removed at the end, so one entry per distinct key remains after any original items
            ' beyond the first N.
            If Not TipoDocumento.UbicacionesBodega.Contains(key) Then TipoDocumento.UbicacionesBodega.Add(Ubicaciones, key)
            i = i + 1
        Next
        For i = 1 To DatosP.Rows.Count
            TipoDocumento.UbicacionesBodega.Remove(1)
        Next

    End Sub

    ''' <summary>
    ''' Fills TipoDocumento.DBTipoDoctos in place with the same overwrite, re-add by TipoDocto and
    ''' trim-the-front scheme. It reads the columns of LoadTipoDocumentos or
    ''' LoadTipoDocumentosSistema, including SegPermisos, SegParametro and SegUsr. The collection
    ''' must hold at least as many items as there are rows.
    ''' </summary>
    Public Sub CargarColeccionParamTipoDoctos(ByVal ds As DataSet)
        Dim rf As DataRow
        Dim DatosP As DataTable
        Dim i As Integer
        Dim j As Integer
        Dim tFactor(20) As Integer
        Dim tProdAux(20) As Boolean
        Dim tProdValor(20) As Boolean
        Dim ListaSug As String
        DatosP = ds.Tables(0)
        i = 1
        For Each rf In DatosP.Rows

            TipoDocumentoP = TipoDocumento.DBTipoDoctos.Item(i)

            With TipoDocumentoP
                .Vigente = FuncDA.Sql2Vb(rf("vigente").ToString, 11)
                .TipoDocto = FuncDA.Sql2Vb(rf("Tipodocto").ToString, 8)
                .Clase = FuncDA.Sql2Vb(rf("Clase"), 8)
                .sistema = FuncDA.Sql2Vb(rf("Sistema"), 8)
                .FactorMonto = FuncDA.Sql2Vb(rf("FactorMonto"), 20)
                .FactorInventario = FuncDA.Sql2Vb(rf("FactorInventario"), 20)
                .FactorInvProyectado = FuncDA.Sql2Vb(rf("FactorInvProyectado"), 20)
                .FactorMontoProyectado = FuncDA.Sql2Vb(rf("FactorMontoProyectado"), 20)
                .Referencia = FuncDA.Sql2Vb(rf("Referencia"), 8)
                .Valorizado = FuncDA.Sql2Vb(rf("Valorizado"), 11)
                .CalculoCosto = FuncDA.Sql2Vb(rf("CalculoCosto"), 8)
                .OrigenCosto = FuncDA.Sql2Vb(rf("OrigenCosto"), 8)
                .ImptoIncluido = FuncDA.Sql2Vb(rf("ImptoIncluido"), 11)
                .Emision = FuncDA.Sql2Vb(rf("Emision"), 11)
                .ValidaCredito = FuncDA.Sql2Vb(rf("ValidaCredito"), 11)
                .Aprobacion = FuncDA.Sql2Vb(rf("Aprobacion"), 11)
                .Tipopago = FuncDA.Sql2Vb(rf("CondPago"), 8)
                .Cliente = FuncDA.Sql2Vb(rf("Cliente"), 11)
                .Bodega = FuncDA.Sql2Vb(rf("Bodega"), 11)
                .CodLocal = FuncDA.Sql2Vb(rf("Local"), 11)
                .Vendedor = FuncDA.Sql2Vb(rf("Vendedor"), 11)
                .FechaVcto = FuncDA.Sql2Vb(rf("FechaVcto"), 11)
                .ListaPrecio = FuncDA.Sql2Vb(rf("ListaPrecio"), 11)
                .ProdSerie = FuncDA.Sql2Vb(rf("ProdSerie"), 11)
                .ProdLote = FuncDA.Sql2Vb(rf("ProdLote"), 11)
                .ProdBodega = FuncDA.Sql2Vb(rf("ProdBodega"), 11)
                .Ubicacion = FuncDA.Sql2Vb(rf("Ubicacion"), 11)
                .ProdUbicacion = FuncDA.Sql2Vb(rf("Ubicacion"), 11) 'Se usa lo mismo que para documento
                .ProdCentroCosto = FuncDA.Sql2Vb(rf("ProdCentroCosto"), 11)
                .ProdFechaEntrega = FuncDA.Sql2Vb(rf("ProdFechaEntrega"), 11)
                .ProdFechaVcto = FuncDA.Sql2Vb(rf("ProdFechavcto"), 11)
                .AsignaNumero = FuncDA.Sql2Vb(rf("AsignaNumero"), 11)
                .LargoSerie = FuncDA.Sql2Vb(rf("LargoSerie"), 20)
                .LargoNumero = FuncDA.Sql2Vb(rf("LargoNumero"), 20)
                .SerieDocto = FuncDA.Sql2Vb(rf("Seriedocto"), 8)
                .DoctoPropio = FuncDA.Sql2Vb(rf("DoctoPropio"), 11)
                .TipoCtaCte = FuncDA.Sql2Vb(rf("TipoCtaCte"), 8)
                .IsFiscal = FuncDA.Sql2Vb(rf("DoctoFiscal"), 11)
                .Analisis = FuncDA.Sql2Vb(rf("Analisis"), 11)
                .Analisis1 = FuncDA.Sql2Vb(rf("AnalisisE1"), 11)
                .Analisis2 = FuncDA.Sql2Vb(rf("AnalisisE2"), 11)
                .Analisis3 = FuncDA.Sql2Vb(rf("AnalisisE3"), 11)
                .Analisis4 = FuncDA.Sql2Vb(rf("AnalisisE4"), 11)
                .Analisis5 = FuncDA.Sql2Vb(rf("AnalisisE5"), 11)
                .Analisis6 = FuncDA.Sql2Vb(rf("AnalisisE6"), 11)
                .Analisis7 = FuncDA.Sql2Vb(rf("AnalisisE7"), 11)
                .Analisis8 = FuncDA.Sql2Vb(rf("AnalisisE8"), 11)
                .Analisis9 = FuncDA.Sql2Vb(rf("AnalisisE9"), 11)
                .Analisis10 = FuncDA.Sql2Vb(rf("AnalisisE10"), 11)
                .Analisis11 = FuncDA.Sql2Vb(rf("AnalisisE11"), 11)
                .Analisis12 = FuncDA.Sql2Vb(rf("AnalisisE12"), 11)
                .Analisis13 = FuncDA.Sql2Vb(rf("AnalisisE13"), 11)
                .Analisis14 = FuncDA.Sql2Vb(rf("AnalisisE14"), 11)
                .Analisis15 = FuncDA.Sql2Vb(rf("AnalisisE15"), 11)
                .Analisis16 = FuncDA.Sql2Vb(rf("AnalisisE16"), 11)
                .Analisis17 = FuncDA.Sql2Vb(rf("AnalisisE17"), 11)
                .Analisis18 = FuncDA.Sql2Vb(rf("AnalisisE18"), 11)
                .Analisis19 = FuncDA.Sql2Vb(rf("AnalisisE19"), 11)
                .Analisis20 = FuncDA.Sql2Vb(rf("AnalisisE20"), 11)
                .Analisis21 = FuncDA.Sql2Vb(rf("AnalisisE21"), 11)
                .Analisis22 = FuncDA.Sql2Vb(rf("AnalisisE22"), 11)
                .Analisis23 = FuncDA.Sql2Vb(rf("AnalisisE23"), 11)
                .Analisis24 = FuncDA.Sql2Vb(rf("AnalisisE24"), 11)
                .Analisis25 = FuncDA.Sql2Vb(rf("AnalisisE25"), 11)
                .Analisis26 = FuncDA.Sql2Vb(rf("AnalisisE26"), 11)
                .Analisis27 = FuncDA.Sql2Vb(rf("AnalisisE27"), 11)
                .Analisis28 = FuncDA.Sql2Vb(rf("AnalisisE28"), 11)
                .Analisis29 = FuncDA.Sql2Vb(rf("AnalisisE29"), 11)
                .Analisis30 = FuncDA.Sql2Vb(rf("AnalisisE30"), 11)


                .ProdAnalisis1 = FuncDA.Sql2Vb(rf("Analisis1"), 11)
                .ProdAnalisis2 = FuncDA.Sql2Vb(rf("Analisis2"), 11)
                .ProdAnalisis3 = FuncDA.Sql2Vb(rf("Analisis3"), 11)
                .ProdAnalisis4 = FuncDA.Sql2Vb(rf("Analisis4"), 11)
                .ProdAnalisis5 = FuncDA.Sql2Vb(rf("Analisis5"), 11)
                .ProdAnalisis6 = FuncDA.Sql2Vb(rf("Analisis6"), 11)
                .ProdAnalisis7 = FuncDA.Sql2Vb(rf("Analisis7"), 11)
                .ProdAnalisis8 = FuncDA.Sql2Vb(rf("Analisis8"), 11)
                .ProdAnalisis9 = FuncDA.Sql2Vb(rf("Analisis9"), 11)
                .ProdAnalisis10 = FuncDA.Sql2Vb(rf("Analisis10"), 11)
                .ProdAnalisis11 = FuncDA.Sql2Vb(rf("Analisis11"), 11)
                .ProdAnalisis12 = FuncDA.Sql2Vb(rf("Analisis12"), 11)
                .ProdAnalisis13 = FuncDA.Sql2Vb(rf("Analisis13"), 11)
                .ProdAnalisis14 = FuncDA.Sql2Vb(rf("Analisis14"), 11)
                .ProdAnalisis15 = FuncDA.Sql2Vb(rf("Analisis15"), 11)
                .ProdAnalisis16 = FuncDA.Sql2Vb(rf("Analisis16"), 11)
                .ProdAnalisis17 = FuncDA.Sql2Vb(rf("Analisis17"), 11)
                .ProdAnalisis18 = FuncDA.Sql2Vb(rf("Analisis18"), 11)
                .ProdAnalisis19 = FuncDA.Sql2Vb(rf("Analisis19"), 11)
                .ProdAnalisis20 = FuncDA.Sql2Vb(rf("Analisis20"), 11)
                .ProdAnalisis21 = FuncDA.Sql2Vb(rf("Analisis21"), 11)
                .ProdAnalisis22 = FuncDA.Sql2Vb(rf("Analisis22"), 11)
                .ProdAnalisis23 = FuncDA.Sql2Vb(rf("Analisis23"), 11)
                .ProdAnalisis24 = FuncDA.Sql2Vb(rf("Analisis24"), 11)
                .ProdAnalisis25 = FuncDA.Sql2Vb(rf("Analisis25"), 11)
                .ProdAnalisis26 = FuncDA.Sql2Vb(rf("Analisis26"), 11)
                .ProdAnalisis27 = FuncDA.Sql2Vb(rf("Analisis27"), 11)
                .ProdAnalisis28 = FuncDA.Sql2Vb(rf("Analisis28"), 11)
                .ProdAnalisis29 = FuncDA.Sql2Vb(rf("Analisis29"), 11)
                .ProdAnalisis30 = FuncDA.Sql2Vb(rf("Analisis30"), 11)

                .FormulaIntCompuesto = FuncDA.Sql2Vb(rf("InteresCompuesto"), 8)
                .ClasificaDocto = FuncDA.Sql2Vb(rf("ClasificaDocto"), 8)

                ' A fresh zeroed array is made for each row, and it is always assigned to Factor
                ' below. A type without ImptoIncluido therefore ends up with all twenty factors at
                ' 0.
                ReDim tFactor(20)
                If .ImptoIncluido Then
                    For j = 1 To 20
                        tFactor(j) = FuncDA.Sql2Vb(rf("Factor" & Format(j, "")), 20)
                    Next
                End If
                ReDim tProdAux(20)
                ReDim tProdValor(20)
                ' IsAuxContab becomes True when any of ProdAux1..20 or ProdValor1..20 is non-zero.
                ' For example, ProdAux3 = 1 is enough. The code never sets it to False, so an
                ' object already flagged keeps the flag.
                For j = 1 To 20
                    tProdAux(j) = (FuncDA.Sql2Vb(rf("ProdAux" & Format(j, "")), 20) <> 0)
                    tProdValor(j) = (FuncDA.Sql2Vb(rf("ProdValor" & Format(j, "")), 20) <> 0)
                    If tProdAux(j) = True Or tProdValor(j) = True Then .IsAuxContab = True
                Next

                .ProdAux = tProdAux
                .ProdValor = tProdValor
                .Factor = tFactor

                .ValorCero = FuncDA.Sql2Vb(rf("Valorcero"), 11)

                .PorcLista = FuncDA.Sql2Vb(rf("PorcLista"), 11)
                .ValStockN = FuncDA.Sql2Vb(rf("ValStockN"), 11)
                .CentIngDocto = FuncDA.Sql2Vb(rf("CentIngDocto"), 11)
                .RescataFormulas = FuncDA.Sql2Vb(rf("RescataFormulas"), 11)
                .advstockminimo = FuncDA.Sql2Vb(rf("Adviertestock"), 11)

                .UniMedDynamic = FuncDA.Sql2Vb(rf("UniMedDynamic"), 11)
                .UniMedDynamicFac = FuncDA.Sql2Vb(rf("UniMedDynamicfac"), 11)
                .Multipagina = FuncDA.Sql2Vb(rf("Multipagina"), 11)
                .NLINEAS = FuncDA.Sql2Vb(rf("NLineasMultipag"), 3)
                .FormatoImpresion = FuncDA.Sql2Vb(rf("FormatoImpresion"), 8)
                .AsignaNumero = FuncDA.Sql2Vb(rf("AsignaNumero"), 11)
                .FolClase = FuncDA.Sql2Vb(rf("FolioClase"), 8)
                .DatosDocto = FuncDA.Sql2Vb(rf("DatosDoctoPV"), 11)

                .IsFiscal = FuncDA.Sql2Vb(rf("DoctoFiscal"), 11)

                .CentroCosto = FuncDA.Sql2Vb(rf("CentroCosto"), 11)
                .DetalleSimple = FuncDA.Sql2Vb(rf("DetalleSimple"), 11)
                .AsientoTipo = FuncDA.Sql2Vb(rf("AsientoTipo"), 8)
                .Prod = FuncDA.Sql2Vb(rf("Prod"), 11)
                .TicketCambio = FuncDA.Sql2Vb(rf("TicketCambio"), 11)
                .Zona = FuncDA.Sql2Vb(rf("Zona"), 11)
                .TipoCta = FuncDA.Sql2Vb(rf("TipoCta"), 11)
                .LeeRapido = FuncDA.Sql2Vb(rf("LeeRapido"), 11)
                .GlosaDocto = FuncDA.Sql2Vb(rf("GlosaDocto"), 8)
                .KVirtual = FuncDA.Sql2Vb(rf("KitVirtual"), 11)

                .TipoPorcentajeDr2 = FuncDA.Sql2Vb(rf("TipoPorcentajeDr2"), 8)
                .TipoPorcentajeDr3 = FuncDA.Sql2Vb(rf("TipoPorcentajeDr3"), 8)
                .TipoPorcentajeDr4 = FuncDA.Sql2Vb(rf("TipoPorcentajeDr4"), 8)
                .TipoPorcentajeDr5 = FuncDA.Sql2Vb(rf("TipoPorcentajeDr5"), 8)
                ' UnicoPorcentaje is True only when all four discount percentage types are empty.
                ' For example, TipoPorcentajeDr3 = "P" makes it False.
                .UnicoPorcentaje = (.TipoPorcentajeDr2 = "" And .TipoPorcentajeDr3 = "" And .TipoPorcentajeDr4 = "" And .TipoPorcentajeDr5 = "")

                .ProrrateoConcepto = FuncDA.Sql2Vb(rf("ProrrateoConcepto"), 8)
                ' For a non-fiscal type, DoctoCanje takes the associated type. Canje is False for
                ' a 'Devolucion (v)' with no associated type and keeps its current value when one
                ' is given. For other classes, Canje is True exactly when an associated type is
                ' given. A fiscal type instead puts the associated type in Doctoexento and clears
                ' Canje and DoctoCanje.
                If .IsFiscal = False Then
                    If .Clase = "Devolucion (v)" Then
                        If FuncDA.Sql2Vb(rf("TipoDoctoAsociado"), 8) <> "" Then
                        Else
                            .Canje = False
                        End If
                    Else
                        .Canje = IIf(FuncDA.Sql2Vb(rf("TipoDoctoAsociado"), 8) <> "", True, False)
                    End If
                    .DoctoCanje = FuncDA.Sql2Vb(rf("TipoDoctoAsociado"), 8)
                Else
                    .Canje = False
                    .DoctoCanje = ""
                    .Doctoexento = FuncDA.Sql2Vb(rf("TipoDoctoAsociado"), 8)
                End If
                If .IsFiscal = True Then
                    ' Adds one extra query for each fiscal row, inside the same transaction.
                    ' Because the arguments are properties passed ByRef, VB writes the results
                    ' back to DoctoPrevioAsociado and DoctoPrevioAsociadoClase after the call.
                    DoctoPrevioAsociadoIF(.TipoDocto, .DoctoPrevioAsociado, .DoctoPrevioAsociadoClase)

                End If
                ListaSug = FuncDA.Sql2Vb(rf("SegPermisos"), 8)
                ' Each position of SegPermisos grants one right: 1 is R, 2 is W, 3 is X and 4 is
                ' D. For example, "RW-D" allows read, write and delete, but not execute. Mid
                ' returns "" past the end, so a short or null value denies the missing rights.
                ' SegEnabled is True when a user row or a '*' row matched.
                .SegAllowRead = (Mid(ListaSug, 1, 1) = "R")
                .SegAllowWrite = (Mid(ListaSug, 2, 1) = "W")
                .SegAllowExecute = (Mid(ListaSug, 3, 1) = "X")
                .SegAllowDelete = (Mid(ListaSug, 4, 1) = "D")
                .SegParametro = FuncDA.Sql2Vb(rf("SegParametro"), 8)
                .SegEnabled = FuncDA.Sql2Vb(rf("SegUsr"), 8) <> ""

            End With
            TipoDocumento.DBTipoDoctos.Add(TipoDocumentoP, TipoDocumentoP.TipoDocto)
            ' The field is cleared after each row so it no longer points at the object that is now
            ' stored in the collection.
            TipoDocumentoP = Nothing
            i = i + 1
        Next
        For i = 1 To DatosP.Rows.Count
            TipoDocumento.DBTipoDoctos.Remove(1)
        Next

    End Sub

    ''' <summary>
    ''' Returns the cached TipoDocumento.CorrelativoNuevo while it is non-zero. Otherwise it takes
    ''' numbers from TipoDocumento.CorrelativoActual until one is not yet used in Documento. For
    ''' example, if the counter is 41 and document 42 exists, the first pass takes 42 and discards
    ''' it, and the second pass returns 43. The result is cached until something sets
    ''' CorrelativoNuevo back to 0.
    ''' </summary>
    Public Function GetCorrelativo(ByVal TipoDocto As String, ByRef MsgErr As String) As Double
        Dim sql As New VSQL
        Dim dr As SqlDataReader
        Dim ListadoSQL As String
        Dim Mystring As New System.Text.StringBuilder
        Dim Listado As DataSet
        Listado = New DataSet
        Dim correlativo As Double
        '*************************************************************************************************
        'Actualiza correlativo actual a hacer numero inicial en documento, no tiene obligacion de asignar
        '*************************************************************************************************
        If Not TipoDocumento.CorrelativoNuevo = 0 Then Return TipoDocumento.CorrelativoNuevo
        Dim Commit As Boolean
        Do
            Try
                ' A new transaction is opened on each pass. The UPDATE and the read-back run
                ' inside it, so the value read is the one this update wrote, because SQL Server
                ' keeps the updated row locked until the commit.
                BeginTransaccion(TipoDocumento.ConexionGL)

                sql.Open(TipoDocumento.ConexionGL, Trans)
                sql.ClearParameter()
                Mystring.Remove(0, Mystring.Length)
                ListadoSQL = "UPDATE TipoDocumento SET CorrelativoActual = CorrelativoActual+1 " & _
                             "WHERE Empresa = '$EMPRESA$' and TipoDocto = '$TIPODOCTO$'"

                ListadoSQL = Replace(ListadoSQL, "$EMPRESA$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
                ListadoSQL = Replace(ListadoSQL, "$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
                Mystring.Append(ListadoSQL)
                sql.tSql = Mystring.ToString
                ' The UPDATE returns no rows, but ExecuteSql still gives back a reader, which is
                ' closed at once.
                dr = sql.ExecuteSql(MsgErr)
                dr.Close()

                Commit = True


                ListadoSQL = "Select CorrelativoActual FROM TipoDocumento " & _
                             "WHERE Empresa = '$EMPRESA$' and TipoDocto = '$TIPODOCTO$'"
                ListadoSQL = Replace(ListadoSQL, "$EMPRESA$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
                ListadoSQL = Replace(ListadoSQL, "$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
                sql.ClearParameter()
                Mystring.Remove(0, Mystring.Length)
                Mystring.Append(ListadoSQL)
                sql.tSql = Mystring.ToString
                dr = sql.ExecuteSql(MsgErr)
                If Not IsNothing(dr) Then
                    If dr.Read Then
                        correlativo = FuncDA.Sql2Vb(dr("CorrelativoActual"), 5)
                    End If
                End If
                dr.Close()

                CommitTransaccion()
                Commit = False

                ' A value of 0 means no TipoDocumento row was read, so the loop ends. 0 is cached,
                ' and the cache check means the next call tries again.
                If correlativo = 0 Then Exit Do

                'VeRSI EL NUMERO INICIAL ASIGNADO EXISTE EN DOCUMENTO, SI EXISTE ASIGNA CERO Y BUSCA OTRO
                ListadoSQL = "SELECT Correlativo FROM Documento " & _
                             "WHERE Empresa = '$EMPRESA$' and TipoDocto = '$TIPODOCTO$' and Correlativo = $CORRELATIVO$"
                ListadoSQL = Replace(ListadoSQL, "$EMPRESA$", FuncDA.Vb2Sql(TipoDocumento.Empresa, 8))
                ListadoSQL = Replace(ListadoSQL, "$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
                ' The number is inserted without quotes, so the query compares it as a number.
                ListadoSQL = Replace(ListadoSQL, "$CORRELATIVO$", FuncDA.Vb2Sql(correlativo, 5))
                sql.ClearParameter()
                Mystring.Remove(0, Mystring.Length)
                Mystring.Append(ListadoSQL)
                sql.tSql = Mystring.ToString
                dr = sql.ExecuteSql(MsgErr)
                If Not IsNothing(dr) Then
                    If dr.Read Then
                        correlativo = 0
                    End If
                End If
                dr.Close()

            Catch ex As Exception
                ' A failure rolls back any open transaction and ends the loop, leaving the error
                ' text in MsgErr.
                If Trans IsNot Nothing Then RollbackTransaccion()
                MsgErr = ex.Message
                Exit Do
            End Try
        Loop Until correlativo <> 0

        ' Stores the result so later calls return the same number without touching the counter.
        TipoDocumento.CorrelativoNuevo = correlativo
        Return TipoDocumento.CorrelativoNuevo
    End Function

End Class
