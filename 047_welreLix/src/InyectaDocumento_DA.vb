' Answers lookup questions for one company about accounts, document types, documents and products,
' and reads a stored document's header, line, payment and value rows back as DataTables. Each
' public method other than the constructor creates its own data-access SQL wrapper, opens a
' connection, runs one query, closes the connection and returns. No connection or transaction is
' shared, so after construction the methods can be called in any order. Single-value lookups
' splice quote-doubled text into SQL templates and read the first column of the first row with
' ExecuteScalar. The four document readers instead pass named parameters through LeerTabla, and on
' an exception every method tries to close its connection and rethrows.
Imports DraviFen.AccesoDatos


Public Class InyectaDocumento_DA
    Private gEmpresa As String
    ''' <summary>
    ''' Read only by GetTiposDocumento, where it is matched against TipoDocumentoSeg.usr alongside
    ''' the '*' row.
    ''' </summary>
    Private gUsuario As String
    Private gArchivo As String
    ''' <summary>
    ''' Handed to ConnectionOpen in every method; a fresh connection is opened from it on each call.
    ''' </summary>
    Private gStrConexion As String
    ''' <summary>
    ''' Passed to the SQL wrapper's constructor and set as CommandTimeout in LeerTabla; the
    ''' SqlCommand objects built directly in the scalar lookups are not given it, so they keep
    ''' SqlCommand's default.
    ''' </summary>
    Private gTimeOut As Integer

    ''' <summary>
    ''' Only stores the settings; no connection is opened here, so a bad connection string first
    ''' shows up as an exception from the first query.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer, ByVal Usuario As String)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTimeOut = QueryTimeOut
        gUsuario = Usuario
    End Sub

    ''' <summary>
    ''' True when the company has at least one con_ctacon row with this alias_cuenta; only the row
    ''' count is used, not the selected columns.
    ''' </summary>
    Public Function ExisteCuenta(ByVal alias_cuenta As String) As Boolean
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Try

            Dim strsql As String
            Dim ds As DataTable = Nothing


            oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConsulta.ConnectionOpen(gStrConexion)
            ' Placeholders sit inside single quotes, so each value is passed through TextoSQL
            ' first; an alias such as A'1 becomes 'A''1' and the quote stays part of the literal
            ' instead of ending it.
            strsql = " select * from con_ctacon " & _
                     " where empresa ='$EMPRESA$' and alias_cuenta='$ALIASCUENTA$'"
            strsql = Replace(strsql, "$EMPRESA$", TextoSQL(gEmpresa))
            strsql = Replace(strsql, "$ALIASCUENTA$", TextoSQL(alias_cuenta))
            oConsulta.Read(strsql, ds)
            ' Zero rows gives False; one row or several duplicates all give True.
            If ds.Rows.Count > 0 Then
                ExisteCuenta = True
            Else
                ExisteCuenta = False
            End If

            ds = Nothing
            oConsulta.ConnectionClose()


            Return ExisteCuenta

        Catch ex As Exception
            ' The Nothing test covers a failure in the wrapper's constructor, before oConsulta has
            ' been assigned.
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same row-count test as ExisteCuenta, against TIPODOCUMENTO by company and type. The
    ''' connection is created and opened before the Try, so a failure there propagates without
    ''' reaching the Catch.
    ''' </summary>
    Public Function ExisteTipoDocto(ByVal TipoDocto As String) As Boolean
        Dim oConsulta As DraviFen.AccesoDatos.SQL
        Dim strsql As String
        Dim ds As DataTable = Nothing
        
        ExisteTipoDocto = False
        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        strsql = "SELECT TIPODOCTO " & _
                 "FROM TIPODOCUMENTO " & _
                 "WHERE EMPRESA='$EMPRESA$'  " & _
                 "AND TIPODOCTO ='$TIPODOCTO$'"
        strsql = Replace(strsql, "$EMPRESA$", TextoSQL(gEmpresa))
        strsql = Replace(strsql, "$TIPODOCTO$", TextoSQL(TipoDocto))
        oConsulta.Read(strsql, ds)
        If ds.Rows.Count > 0 Then
            ExisteTipoDocto = True
        Else
            ExisteTipoDocto = False
        End If

        ds = Nothing
        oConsulta.ConnectionClose()

        Return ExisteTipoDocto
        Catch ex As Exception
            ' oConsulta is always assigned before the Try here, so no Nothing test is needed
            ' before closing.
            oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the cuenta column of the company's con_ctacon row for this alias. ExecuteScalar
    ''' yields the first column of the first row, or Nothing when no row matches, and CStr passes
    ''' that Nothing on; VB string comparison treats it as equal to "".
    ''' </summary>
    Public Function LeerCuenta(ByVal Alias_cuenta As String) As String
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ind_tipdoc As String = ""

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select cuenta from con_ctacon " & _
                    "where empresa='$EMPRESA$' and alias_cuenta='$ALIAS_CUENTA$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$ALIAS_CUENTA$", TextoSQL(Alias_cuenta))

            ' The command runs on the connection the wrapper exposes as oConexion, which
            ' ConnectionOpen has just opened; it must run before ConnectionClose.
            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ind_tipdoc = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            Return ind_tipdoc

        Catch ex As Exception
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same lookup pattern as LeerCuenta, returning the raw ind_tipdoc text of the account;
    ''' interpreting the flag is left to the caller.
    ''' </summary>
    Public Function ExigeTipo_documento(ByVal Alias_cuenta As String) As String
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ind_tipdoc As String = ""

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select ind_tipdoc from con_ctacon " & _
                    "where empresa='$EMPRESA$' and alias_cuenta='$ALIAS_CUENTA$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$ALIAS_CUENTA$", TextoSQL(Alias_cuenta))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ind_tipdoc = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing


            Return ind_tipdoc

        Catch ex As Exception
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' True when a document with this company, type and correlativo exists in documento. For the
    ''' COMPRA system the IdCtaCte must also match, so two purchase documents with the same
    ''' correlativo but different IdCtaCte are told apart.
    ''' </summary>
    Public Function ExisteDocumento(ByVal tipoDocto As String, _
                                 ByVal sistema As String, _
                                 ByVal idctacte As String, _
                                 ByVal correlativo As Long) As Boolean

        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As DataTable
        Dim strError As String = ""

        ' Starts as True and is only set False after the query has run and returned no rows.
        ExisteDocumento = True

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select * from documento " & _
                     "where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' " & _
                     "and correlativo='$CORRELATIVO$' "

            ' UCase makes the test case-insensitive, so "compra" and "Compra" also add the
            ' IdCtaCte clause; any other system matches on company, type and correlativo alone.
            strsql = IIf(UCase(sistema) = "COMPRA", strsql + "and IdCtaCte='$IDCTACTE$'", strsql)

            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(tipoDocto))
            ' The Long is turned into text by implicit conversion, so correlativo 1234 gives
            ' correlativo='1234'; it needs no TextoSQL because a number holds no quotes.
            strsql = strsql.Replace("$CORRELATIVO$", correlativo)
            ' When the IdCtaCte clause was not appended there is no placeholder left, and this
            ' Replace leaves the string unchanged.
            strsql = strsql.Replace("$IDCTACTE$", TextoSQL(idctacte))

            oConex.Read(strsql, ds)
            ' The connection is closed before the rows are inspected; ds has already been filled
            ' by Read.
            oConex.ConnectionClose()
            oConex = Nothing

            If ds.Rows.Count > 0 Then
                ExisteDocumento = True
            Else
                ExisteDocumento = False
            End If

        Catch ex As Exception
            oConex.ConnectionClose()
            oConex = Nothing
            ExisteDocumento = True
            Throw ex
        End Try

    End Function

    '*** Agregaedo para la carga Folios 09/03/09
    Public Function ExisteGen_Documento(ByVal tipoDocto As String, _
                             ByVal sistema As String, _
                             ByVal idctacte As String, _
                             ByVal correlativo As Long) As Boolean
        ' Same test as ExisteDocumento, including the COMPRA-only IdCtaCte clause and the quoted
        ' correlativo, but against gen_documento; a document present in only one of the two tables
        ' is found only by the matching method.
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As DataTable
        Dim strError As String = ""

        ExisteGen_Documento = True

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select * from gen_documento " & _
                     "where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' " & _
                     "and correlativo='$CORRELATIVO$' "

            strsql = IIf(UCase(sistema) = "COMPRA", strsql + "and IdCtaCte='$IDCTACTE$'", strsql)

            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(tipoDocto))
            strsql = strsql.Replace("$CORRELATIVO$", correlativo)
            strsql = strsql.Replace("$IDCTACTE$", TextoSQL(idctacte))

            oConex.Read(strsql, ds)
            oConex.ConnectionClose()
            oConex = Nothing

            If ds.Rows.Count > 0 Then
                ExisteGen_Documento = True
            Else
                ExisteGen_Documento = False
            End If

        Catch ex As Exception
            oConex.ConnectionClose()
            oConex = Nothing
            ExisteGen_Documento = True
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the sistema column of the document type, filtering the company by gEmpresa. With no
    ''' matching type, ExecuteScalar gives Nothing and so does the result.
    ''' </summary>
    Public Function SistemaDocumento(ByVal Empresa As String, ByVal tipoDocto As String) As String
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim sistema As String = ""

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select sistema from tipodocumento " & _
                    "where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(tipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            sistema = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            Return sistema

        Catch ex As Exception
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Same single-column lookup as ExigeTipo_documento, returning the account's ind_referencia
    ''' text unchanged.
    ''' </summary>
    Public Function ExigeReferencia(ByVal Alias_cuenta As String) As String
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ind_referencia As String = ""

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = " select ind_referencia from con_ctacon " & _
                    "where empresa='$EMPRESA$' and alias_cuenta='$ALIAS_CUENTA$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$ALIAS_CUENTA$", TextoSQL(Alias_cuenta))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ind_referencia = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            Return ind_referencia

        Catch ex As Exception
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' The query's coalesce turns a NULL TipoCtaCte into '', so a type whose column is NULL or
    ''' empty gives False and any other value gives True. When no type row exists, ExecuteScalar
    ''' gives Nothing, neither Return runs, and the function ends with its default value False.
    ''' </summary>
    Public Function RequiereCtaCte(ByVal TipoDocto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""

        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(TipoCtaCte, '') 'TipoCtaCte' " & _
                     " from TipoDocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If Not (IsNothing(ds)) Then
                If (ds = "") Then
                    Return False
                Else
                    Return True
                End If
            End If

        Catch ex As Exception
            RequiereCtaCte = True
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Runs the same query as RequiereCtaCte but decides with ds &lt;&gt; "" alone; since VB
    ''' compares Nothing as "", a missing type also gives False, so both methods return the same
    ''' results.
    ''' </summary>
    Public Function DoctoRequiereCtaCte(ByVal TipoDocto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(TipoCtaCte, '') 'TipoCtaCte' " & _
                     " from TipoDocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If (ds <> "") Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            DoctoRequiereCtaCte = True
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the TipoCtaCte value itself: '' when the column is NULL (through coalesce) and
    ''' Nothing when the type does not exist.
    ''' </summary>
    Public Function DoctoTipoCtaCte(ByVal TipoDocto As String) As String
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        Dim TipoCtaCte As String = ""


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(tipoCtaCte, '') 'tipoCtaCte' " & _
                     " from TipoDocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            TipoCtaCte = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            Return TipoCtaCte

        Catch ex As Exception
            TipoCtaCte = ""
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' True only when the type's ProdSerie is exactly "S". A NULL flag becomes 'N' in the query, a
    ''' missing type gives Nothing and takes the first branch, and any other value, 'N' included,
    ''' gives False.
    ''' </summary>
    Public Function DoctoProdSerie(ByVal TipoDocto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        Dim ProdSerie As Boolean = False


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(ProdSerie, 'N') 'ProdSerie' " & _
                     " from TipoDocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return False
            ElseIf ds = "S" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            DoctoProdSerie = False
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same "S"-only rule as DoctoProdSerie, applied to the Prodlote column of the document type.
    ''' </summary>
    Public Function DoctoProdLote(ByVal TipoDocto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        Dim ProdLote As Boolean = False


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(Prodlote, 'N') 'Prodlote' " & _
                     " from TipoDocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TIPODOCTO$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TIPODOCTO$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return False
            ElseIf ds = "S" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            DoctoProdLote = False
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Uses the same "S"-only rule as DoctoProdSerie. A product code that does not exist also gives
    ''' False, so this cannot tell an unknown product from one without the flag; ExisteProducto
    ''' makes that distinction.
    ''' </summary>
    Public Function ProdSerie(ByVal Producto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        ProdSerie = False


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            ' This reads the product's own serie flag, not the document type's. As in
            ' DoctoProdSerie, the query maps a NULL flag to 'N'.
            strsql = "select coalesce(serie, 'N') 'serie' " & _
                     " from producto " & _
                     " where empresa='$EMPRESA$' and producto = '$Producto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$Producto$", TextoSQL(Producto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return False
            ElseIf ds = "S" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ProdSerie = False
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Same rule as ProdSerie for the product's lote flag; an unknown product again gives False.
    ''' </summary>
    Public Function ProdLote(ByVal Producto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        ProdLote = False


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            ' This reads the product's own lote flag. As in DoctoProdLote, the query maps a
            ' NULL flag to 'N'.
            strsql = "select coalesce(lote, 'N') 'lote' " & _
                     " from producto " & _
                     " where empresa='$EMPRESA$' and producto = '$Producto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$Producto$", TextoSQL(Producto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return False
            ElseIf ds = "S" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ProdLote = False
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Reads back the product code itself: a non-empty code means the product exists. No row gives
    ''' Nothing and therefore False, and a stored empty code also gives False.
    ''' </summary>
    Public Function ExisteProducto(ByVal Producto As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As String = ""
        Dim existeProd As Boolean = False


        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select producto " & _
                     " from producto " & _
                     " where empresa='$EMPRESA$' and producto = '$Producto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$Producto$", TextoSQL(Producto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ds = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return False
            ElseIf ds <> "" Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ExisteProducto = False
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' True when the product exists and pUni equals either its unidad or its unidadalt column. For
    ''' a product with unidad KG and unidadalt CJ, "CJ" counts 1 and gives True, while "UN" counts 0
    ''' and gives False.
    ''' </summary>
    Public Function UnidadProducto(ByVal Producto As String, ByVal pUni As String) As Boolean
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim QExisteUnidad As Integer 

        Try
            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select count(*) " & _
                     " from producto " & _
                     " where empresa='$EMPRESA$' and producto = '$Producto$' and '$UNIDAD$' IN (unidad, unidadalt)"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$Producto$", TextoSQL(Producto))
            strsql = strsql.Replace("$UNIDAD$", TextoSQL(pUni))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ' count(*) always returns exactly one row, so ExecuteScalar never gives Nothing here;
            ' a missing product simply counts 0.
            QExisteUnidad = CInt(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If QExisteUnidad > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If oConex IsNot Nothing Then oConex.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the type's factorInventario as an Integer. A missing type gives Nothing from
    ''' ExecuteScalar, which is replaced by 1. A stored value goes through CStr and then converts
    ''' implicitly into the Integer ds, so a factor of -1 becomes "-1" and then -1.
    ''' </summary>
    Public Function FactorInventario(ByVal TipoDocto As String) As Integer
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As Integer

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select factorInventario " & _
                     " from tipodocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TipoDocto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TipoDocto$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            Dim valor As Object = cmd.ExecuteScalar
            If valor Is Nothing Then valor = 1
            ds = CStr(valor)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return 1
            Else
                Return ds
            End If

        Catch ex As Exception
            FactorInventario = 1
            If oConex IsNot Nothing Then oConex.ConnectionClose()

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works like FactorInventario on the FactorInvProyectado column, with an extra DBNull mapping.
    ''' </summary>
    Public Function FactorInventarioProyectado(ByVal TipoDocto As String) As Integer
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As Integer

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select FactorInvProyectado " & _
                     " from tipodocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TipoDocto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TipoDocto$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ' Same string-to-Integer path as FactorInventario, applied to FactorInvProyectado. A
            ' NULL factor counts as 0, no projected movement.
            Dim valor As Object = cmd.ExecuteScalar
            ' The order of these two tests keeps the cases apart: a missing type row gives 1,
            ' while an existing row whose factor is NULL gives 0.
            If valor Is Nothing Then valor = 1
            If IsDBNull(valor) Then valor = 0
            ds = CStr(valor)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return 1
            Else
                Return ds
            End If

        Catch ex As Exception
            FactorInventarioProyectado = 1
            If oConex IsNot Nothing Then oConex.ConnectionClose()

            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the product's factor1, with a NULL column turned into 0 by the query's coalesce; the
    ''' scalar goes through CStr and then converts implicitly into the Integer ret.
    ''' </summary>
    Public Function FactorImpto(ByVal Producto As String) As Integer
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ret As Integer

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select coalesce(factor1,0) Factor1 " & _
                     " from producto " & _
                     " where empresa='$EMPRESA$' and Producto = '$Producto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$Producto$", TextoSQL(Producto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            ret = CStr(cmd.ExecuteScalar)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ret) Then
                Return 0
            Else
                Return ret
            End If

        Catch ex As Exception
            FactorImpto = 0
            If oConex IsNot Nothing Then oConex.ConnectionClose()

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as FactorInventario on the type's factormonto column: a missing type gives 1,
    ''' and a stored value is converted through its text into an Integer.
    ''' </summary>
    Public Function FactorMonto(ByVal TipoDocto As String) As Integer
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As Integer

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select factormonto " & _
                     " from tipodocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TipoDocto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TipoDocto$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            Dim valor As Object = cmd.ExecuteScalar
            If valor Is Nothing Then valor = 1
            ds = CStr(valor)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return 1
            Else
                Return ds
            End If

        Catch ex As Exception
            FactorMonto = 1
            If oConex IsNot Nothing Then oConex.ConnectionClose()

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as FactorMonto on FactorMontoProyectado; only a missing type row is defaulted
    ''' to 1.
    ''' </summary>
    Public Function FactorMontoProyectado(ByVal TipoDocto As String) As Integer
        Dim oConex As DraviFen.AccesoDatos.SQL = Nothing
        Dim strsql As String
        Dim ds As Integer

        Try

            oConex = New DraviFen.AccesoDatos.SQL(gTimeOut)
            oConex.ConnectionOpen(gStrConexion)

            strsql = "select FactorMontoProyectado " & _
                     " from tipodocumento " & _
                     " where empresa='$EMPRESA$' and tipodocto = '$TipoDocto$'"
            strsql = strsql.Replace("$EMPRESA$", TextoSQL(gEmpresa))
            strsql = strsql.Replace("$TipoDocto$", TextoSQL(TipoDocto))

            Dim cmd As New SqlClient.SqlCommand(strsql, oConex.oConexion)
            Dim valor As Object = cmd.ExecuteScalar
            If valor Is Nothing Then valor = 1
            ds = CStr(valor)

            oConex.ConnectionClose()
            oConex = Nothing

            If IsNothing(ds) Then
                Return 1
            Else
                Return ds
            End If

        Catch ex As Exception
            FactorMontoProyectado = 1
            If oConex IsNot Nothing Then oConex.ConnectionClose()

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the documento header row for the company, type and correlativo as a DataTable. The
    ''' values are bound as SQL parameters through LeerTabla rather than spliced into the text. The
    ''' connection is opened before the Try, so a failure to open is not routed through the Catch.
    ''' </summary>
    Public Function getEncabezadoDocumento(ByVal TipoDocto As String, ByVal sCorrelativo As String) As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing

        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        ' Most columns are wrapped in coalesce so callers get '' or 0 instead of DBNull, and every
        ' row carries the constant tiporegistro 'E'. Dates become dd/mm/yyyy text through style
        ' 103: fechacierre and fechaaprueba show 01/01/1900 when NULL, while fecha, fechavcto,
        ' fechacomprobante, fechaestado, fechamodif and fechaumodif stay NULL. idDocto,
        ' NroImprimir, telefono and fax are returned without coalesce, and a NULL Clasificacion
        ' becomes '1'.
        strSQL = "SELECT 'E' tiporegistro, coalesce(empresa,'')empresa, coalesce(tipodocto,'') tipodocto, " & _
                "coalesce(correlativo,0) correlativo, coalesce(ctacte,'') ctacte, coalesce(numero,'')numero, Convert(VARCHAR, fecha, 103) fecha, " & _
                "coalesce(proveedor,'')proveedor,  coalesce(cliente,'')cliente, coalesce(bodega,'')bodega, coalesce(bodega2,'')bodega2, " & _
                "coalesce(LOCAL,'') LOCAL, coalesce(comprador,'')comprador,  coalesce(vendedor,'')vendedor, coalesce(centrocosto,'') centrocosto, " & _
                "Convert(VARCHAR, fechavcto, 103) fechavcto,  coalesce(listaprecio,'') listaprecio, coalesce(analisis,'') analisis, " & _
                "coalesce(zona,'')zona, coalesce(tipocta,'')tipocta, coalesce(moneda,'')moneda,  coalesce(paridad,0) paridad, " & _
                "coalesce(reftipodocto,'') reftipodocto, coalesce(refcorrelativo,0) refcorrelativo, coalesce(referenciaexterna,'') referenciaexterna, " & _
                " coalesce(neto,0)neto, coalesce(subtotal,0)subtotal, coalesce(total,0)total, coalesce(netoingreso,0) netoingreso, coalesce(subtotalingreso,0) subtotalingreso, " & _
                " coalesce(totalingreso,0) totalingreso, coalesce(centraliza,'')centraliza, coalesce(valoriza,'')valoriza, coalesce(costeo,'')costeo, " & _
                " coalesce(aprobacion,'')aprobacion, coalesce(tipocomprobante,'')tipocomprobante, coalesce(nrocomprobante,0)nrocomprobante, " & _
                " Convert(VARCHAR, fechacomprobante, 103) fechacomprobante, coalesce(periodolibro,0)periodolibro, coalesce(factormonto,0)factormonto, " & _
                " coalesce(factormontoproyectado,0)factormontoproyectado, coalesce(tipoctacte,'')tipoctacte, coalesce(idctacte,'')idctacte, " & _
                " coalesce(glosa,'') glosa, coalesce(comentario1,'')comentario1, coalesce(comentario2,'')comentario2, coalesce(comentario3,'') comentario3, " & _
                " coalesce(comentario4,'') comentario4, coalesce(estado,'') estado, Convert(VARCHAR, fechaestado, 103) fechaestado, " & _
                " coalesce(nromensaje,0) nromensaje, coalesce(vigencia,'')vigencia, coalesce(emitido,'')emitido, coalesce(porcentajeasignado,0)porcentajeasignado, " & _
                " coalesce(adjuntos,'')adjuntos, coalesce(direccion,'')direccion, coalesce(ciudad,'')ciudad, coalesce(comuna,'')comuna, coalesce(estadodir,'')estadodir, " & _
                " coalesce(pais,'') pais, coalesce(contacto,'') contacto, Convert(VARCHAR, fechamodif, 103) fechamodif, Convert(VARCHAR, fechaumodif, 103) fechaumodif, " & _
                " coalesce(usuariomodif,'')usuariomodif, coalesce(comisioncantidad,0) comisioncantidad, coalesce(comisionlprecio,0)comisionlprecio, " & _
                " coalesce(comisionmonto,0) comisionmonto, coalesce(hora,'')hora, coalesce(caja,'')caja, coalesce(pago,0)pago, coalesce(donacion,0)donacion, " & _
                " coalesce(idapertura,0)idapertura, coalesce(drcondpago,0) drcondpago, coalesce(porcdr1,0)porcdr1, coalesce(porcdr2,0)porcdr2, coalesce(porcdr3,0) porcdr3, coalesce(porcdr4,0) porcdr4, coalesce(multipagina,'')multipagina, coalesce(netobimoneda,0)netobimoneda, " & _
                " coalesce(subtotalbimoneda,0)subtotalbimoneda, coalesce(totalbimoneda,0)totalbimoneda, coalesce(paridadbimoneda,0)paridadbimoneda, " & _
                " coalesce(paridadadic,0)paridadadic, "

        'Agregado Tarea 649611 - 04-06-2014
        strSQL = strSQL + "coalesce(analisise1,'')analisise1, coalesce(analisise2,'')analisise2, coalesce(analisise3,'')analisise3, " & _
                     " coalesce(analisise4,'')analisise4, coalesce(usuarioaprueba,'')usuarioaprueba, coalesce(analisise5,'')analisise5, coalesce(analisise6,'')analisise6, " & _
                     " coalesce(analisise7,'')analisise7, coalesce(analisise8,'')analisise8, coalesce(analisise9,'')analisise9, coalesce(analisise10,'')analisise10, " & _
                      " coalesce(analisise11,'')analisise11, coalesce(analisise12,'')analisise12, coalesce(analisise13,'')analisise13, coalesce(analisise14,'')analisise14, " & _
                     " coalesce(analisise15,'')analisise15, coalesce(analisise16,'')analisise16, coalesce(analisise17,'') analisise17, coalesce(analisise18,'') analisise18, " & _
                     " coalesce(analisise19,'') analisise19, coalesce(analisise20,'')analisise20, coalesce(idfoliosucursal,'')idfoliosucursal, " & _
                     " coalesce(super_dr,'')super_dr, coalesce(usuariocierre,'')usuariocierre, convert(varchar,coalesce(fechacierre,'01/01/1900'),103) fechacierre, " & _
                     " coalesce(analisise21,'') analisise21, coalesce(analisise22,'') analisise22, coalesce(analisise23,'') analisise23, coalesce(analisise24,'') analisise24, coalesce(analisise25,'') analisise25, " & _
                      "  coalesce(analisise26,'') analisise26, coalesce(analisise27,'') analisise27, coalesce(analisise28,'') analisise28, coalesce(analisise29,'') analisise29, coalesce(analisise30,'') analisise30, " & _
                      "  Convert(VARCHAR, Coalesce(fechaaprueba, '01/01/1900'), 103)fechaaprueba,idDocto,NroImprimir,telefono,fax,coalesce(clasificacion,'1') Clasificacion, " & _
                         "  coalesce(analisise31,'') analisise31, coalesce(analisise32,'') analisise32, coalesce(analisise33,'') analisise33, coalesce(analisise34,'') analisise34, coalesce(analisise35,'') analisise35, " & _
                         "  coalesce(analisise36,'') analisise36, coalesce(analisise37,'') analisise37, coalesce(analisise38,'') analisise38, coalesce(analisise39,'') analisise39, coalesce(analisise40,'') analisise40, " & _
                         "  coalesce(analisise41,'') analisise41, coalesce(analisise42,'') analisise42, coalesce(analisise43,'') analisise43, coalesce(analisise44,'') analisise44, coalesce(analisise45,'') analisise45, " & _
                         "  coalesce(analisise46,'') analisise46, coalesce(analisise47,'') analisise47, coalesce(analisise48,'') analisise48, coalesce(analisise49,'') analisise49, coalesce(analisise50,'') analisise50, " & _
                         "  coalesce(analisise51,'') analisise51, coalesce(analisise52,'') analisise52, coalesce(analisise53,'') analisise53, coalesce(analisise54,'') analisise54, coalesce(analisise55,'') analisise55, " & _
                         "  coalesce(analisise56,'') analisise56, coalesce(analisise57,'') analisise57, coalesce(analisise58,'') analisise58, coalesce(analisise59,'') analisise59, coalesce(analisise60,'') analisise60 " & _
                    " FROM DOCUMENTO where empresa = @EMPRESA and tipodocto=@TIPODOCTO and Correlativo = @NUMERO "
        ' The arguments after strSQL are name/value pairs; sCorrelativo is bound as a string
        ' parameter and compared by SQL Server against the Correlativo column.
        ds = LeerTabla(oConsulta, strSQL, "@EMPRESA", gEmpresa, "@TIPODOCTO", TipoDocto, "@NUMERO", sCorrelativo)
        ' LeerTabla leaves the connection open after filling, so closing it here is what releases
        ' it on the success path.
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every documentod line of the given document with tiporegistro 'D'. With no ORDER BY,
    ''' row order is whatever the server returns, so callers needing line order must sort by
    ''' secuencia or linea themselves.
    ''' </summary>
    Public Function getDetalleDocumento(ByVal TipoDocto As String, ByVal Correlativo As String) As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing

        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        ' Text and numeric columns are coalesced to '' or 0. Of the dates, fechaentrega, fecha,
        ' fechamodif and fechavigencialp default to 01/01/1900, while fechavcto is converted
        ' without coalesce and stays NULL when empty.
        strSQL = "SELECT " & _
                    "'D' tiporegistro, " & _
                    "Coalesce(empresa, '') empresa, " & _
                    "Coalesce(tipodocto, '') tipodocto, " & _
                    "Coalesce(correlativo, 0) correlativo," & _
                    "Coalesce(secuencia, 0) secuencia, " & _
                    "Coalesce(linea, 0) linea, " & _
                    "Coalesce(producto, '') producto, " & _
                    "Coalesce(cantidad, 0) cantidad, " & _
                    "Coalesce(precio, 0) precio, " & _
                    "Coalesce(porcentajedr, 0) porcentajedr, " & _
                    "Coalesce(subtotal, 0) subtotal, " & _
                    "Coalesce(impuesto, 0) impuesto, " & _
                    "Coalesce(neto, 0)neto, " & _
                    "Coalesce(drglobal, 0)drglobal, " & _
                    "Coalesce(costo, 0) costo, " & _
                    "Coalesce(total, 0) total, " & _
                    "Coalesce(precioajustado, 0) precioajustado, " & _
                    "Coalesce(unidadingreso, '') unidadingreso, " & _
                    "Coalesce(cantidadingreso, 0) cantidadingreso, " & _
                    "Coalesce(precioingreso, 0) precioingreso, " & _
                    "Coalesce(subtotalingreso, 0) subtotalingreso, " & _
                    "Coalesce(impuestoingreso, 0) impuestoingreso, " & _
                    "Coalesce(netoingreso, 0) netoingreso, " & _
                    "Coalesce(drglobalingreso, 0) drglobalingreso, " & _
                    "Coalesce(totalingreso, 0) totalingreso, " & _
                    "Coalesce(serie, '') serie, " & _
                    "Coalesce(lote, '') lote," & _
                    "Convert(VARCHAR, fechavcto, 103) fechavcto, " & _
                    "Coalesce(tipodoctoorigen, '') tipodoctoorigen, " & _
                    "Coalesce(correlativoorigen, 0) correlativoorigen, " & _
                    "Coalesce(secuenciaorigen, 0) secuenciaorigen, " & _
                    "Coalesce(bodega, '')bodega, " & _
                    "Coalesce(centrocosto, '') centrocosto, " & _
                    "Coalesce(proceso, '') proceso, " & _
                    "Coalesce(factorinventario, 0) factorinventario, " & _
                    "Coalesce(factorinvproyectado, 0) factorinvproyectado, " & _
                    "Convert(VARCHAR, Coalesce(fechaentrega, '01/01/1900'), 103)   fechaentrega, " & _
                    "Coalesce(cantidadasignada, 0)cantidadasignada, " & _
                    "Convert(VARCHAR, Coalesce(fecha, '01/01/1900'), 103) fecha, " & _
                    "Coalesce(nivel, 0) nivel, " & _
                    "Coalesce(secciaproceso, 0) secciaproceso, " & _
                    "Coalesce(comentario, '') comentario, " & _
                    "Coalesce(vigente, '') vigente, " & _
                    "Convert(VARCHAR, Coalesce(fechamodif, '01/01/1900'), 103) fechamodif, " & _
                    "Coalesce(aux_valor1, '') aux_valor1, " & _
                    "Coalesce(aux_valor2, '') aux_valor2, " & _
                    "Coalesce(aux_valor3, '') aux_valor3, " & _
                    "Coalesce(aux_valor4, '') aux_valor4, " & _
                    "Coalesce(aux_valor5, '') aux_valor5, " & _
                    "Coalesce(aux_valor6, '') aux_valor6, " & _
                    "Coalesce(aux_valor7, '') aux_valor7, " & _
                    "Coalesce(aux_valor8, '') aux_valor8, " & _
                    "Coalesce(aux_valor9, '') aux_valor9, " & _
                    "Coalesce(aux_valor10, '') aux_valor10, " & _
                    "Coalesce(aux_valor11, '') aux_valor11, " & _
                    "Coalesce(aux_valor12, '') aux_valor12, " & _
                    "Coalesce(aux_valor13, '') aux_valor13, " & _
                    "Coalesce(aux_valor14, '') aux_valor14, " & _
                    "Coalesce(aux_valor15, '') aux_valor15, " & _
                    "Coalesce(aux_valor16, '') aux_valor16," & _
                    "Coalesce(aux_valor17, '') aux_valor17," & _
                    "Coalesce(aux_valor18, '') aux_valor18," & _
                    "Coalesce(aux_valor19, '') aux_valor19, " & _
                    "Coalesce(aux_valor20, '') aux_valor20, " & _
                    "Coalesce(valor1, '') valor1, " & _
                    "Coalesce(valor2, '') valor2, " & _
                    "Coalesce(valor3, '') valor3, " & _
                    "Coalesce(valor4, '') valor4, " & _
                    "Coalesce(valor5, '') valor5, " & _
                    "Coalesce(valor6, '') valor6, " & _
                    "Coalesce(valor7, '') valor7, " & _
                    "Coalesce(valor8, '') valor8, " & _
                    "Coalesce(valor9, '') valor9, " & _
                    "Coalesce(valor10, '') valor10, " & _
                    "Coalesce(valor11, '') valor11, " & _
                    "Coalesce(valor12, '') valor12, " & _
                    "Coalesce(valor13, '') valor13," & _
                    "Coalesce(valor14, '') valor14, " & _
                    "Coalesce(valor15, '') valor15, " & _
                    "Coalesce(valor16, '') valor16, " & _
                    "Coalesce(valor17, '') valor17, " & _
                    "Coalesce(valor18, '') valor18, " & _
                    "Coalesce(valor19, '') valor19, " & _
                    "Coalesce(valor20, '') valor20, " & _
                    "Coalesce(cup, 0) cup, " & _
                    "Coalesce(ubicacion, '') ubicacion, " & _
                    "Coalesce(ubicacion2, '') ubicacion2, " & _
                    "Coalesce(cuenta, '') cuenta, " & _
                    "Coalesce(rfgrupo1, '') rfgrupo1, " & _
                    "Coalesce(rfgrupo2, '') rfgrupo2, " & _
                    "Coalesce(rfgrupo3, '') rfgrupo3, " & _
                    "Coalesce(estado_prod, '') estado_prod, " & _
                    "Coalesce(placa, '') placa, " & _
                    "Coalesce(transportista, '') transportista, " & _
                    "Coalesce(tipopallet, '') tipopallet, " & _
                    "Coalesce(tipocaja, '') tipocaja, " & _
                    "Coalesce(factorimpto, 0) factorimpto, " & _
                    "Coalesce(serieprint, '') serieprint, " & _
                    "Coalesce(preciobimoneda, 0) preciobimoneda, " & _
                    "Coalesce(subtotalbimoneda, 0) subtotalbimoneda, " & _
                    "Coalesce(impuestobimoneda, 0) impuestobimoneda, " & _
                    "Coalesce(netobimoneda, 0) netobimoneda, " & _
                    "Coalesce(drglobalbimoneda, 0) drglobalbimoneda, " & _
                    "Coalesce(totalbimoneda, 0) totalbimoneda, " & _
                    "Coalesce(preciolistap, 0) preciolistap, " & _
                    "Coalesce(analisis1, '') analisis1, " & _
                    "Coalesce(analisis2, '') analisis2, " & _
                    "Coalesce(analisis3, '') analisis3, " & _
                    "Coalesce(analisis4, '') analisis4, " & _
                    "Coalesce(analisis5, '') analisis5, " & _
                    "Coalesce(analisis6, '') analisis6, " & _
                    "Coalesce(analisis7, '') analisis7, " & _
                    "Coalesce(analisis8, '') analisis8, " & _
                    "Coalesce(analisis9, '') analisis9, " & _
                    "Coalesce(analisis10, '') analisis10, " & _
                    "Coalesce(analisis11, '') analisis11, " & _
                    "Coalesce(analisis12, '') analisis12, " & _
                    "Coalesce(analisis13, '') analisis13, " & _
                    "Coalesce(analisis14, '') analisis14, " & _
                    "Coalesce(analisis15, '') analisis15, " & _
                    "Coalesce(analisis16, '') analisis16, " & _
                    "Coalesce(analisis17, '') analisis17, " & _
                    "Coalesce(analisis18, '') analisis18, " & _
                    "Coalesce(analisis19, '') analisis19, " & _
                    "Coalesce(analisis20, '') analisis20, " & _
                    "Coalesce(unimeddynamic, 0) unimeddynamic, " & _
                    "Coalesce(prodalias, '') prodalias, " & _
                    "Convert(VARCHAR, Coalesce(fechavigencialp, '01/01/1900'), 103)fechavigencialp, " & _
                    "Coalesce(lotedestino, '') lotedestino, " & _
                    "Coalesce(seriedestino, '') seriedestino, " & _
                    "Coalesce(doctoorigenval, '') doctoorigenval, " & _
                    "Coalesce(drglobal1, 0) drglobal1, " & _
                    "Coalesce(drglobal2, 0) drglobal2, " & _
                    "Coalesce(drglobal3, 0) drglobal3, " & _
                    "Coalesce(drglobal4, 0) drglobal4, " & _
                    "Coalesce(drglobal5, 0) drglobal5, " & _
                    "Coalesce(drglobal1ingreso, 0) drglobal1ingreso, " & _
                    "Coalesce(drglobal2ingreso, 0) drglobal2ingreso, " & _
                    "Coalesce(drglobal3ingreso, 0) drglobal3ingreso, " & _
                    "Coalesce(drglobal4ingreso, 0) drglobal4ingreso, " & _
                    "Coalesce(drglobal5ingreso, 0) drglobal5ingreso, " & _
                    "Coalesce(drglobal1bimoneda, 0) drglobal1bimoneda, " & _
                    "Coalesce(drglobal2bimoneda, 0) drglobal2bimoneda, " & _
                    "Coalesce(drglobal3bimoneda, 0) drglobal3bimoneda, " & _
                    "Coalesce(drglobal4bimoneda, 0) drglobal4bimoneda, " & _
                    "Coalesce(drglobal5bimoneda, 0) drglobal5bimoneda, " & _
                    "Coalesce(porcentajedr2, 0) porcentajedr2, " & _
                    "Coalesce(porcentajedr3, 0) porcentajedr3, " & _
                    "Coalesce(porcentajedr4, 0) porcentajedr4, " & _
                    "Coalesce(porcentajedr5, 0) porcentajedr5, " & _
                    "Coalesce(valporcentajedr1, 0) valporcentajedr1, " & _
                    "Coalesce(valporcentajedr2, 0) valporcentajedr2, " & _
                    "Coalesce(valporcentajedr3, 0) valporcentajedr3, " & _
                    "Coalesce(valporcentajedr4, 0) valporcentajedr4, " & _
                    "Coalesce(valporcentajedr5, 0) valporcentajedr5, " & _
                    "Coalesce(valporcentajedr1ingreso, 0) valporcentajedr1ingreso, " & _
                    "Coalesce(valporcentajedr2ingreso, 0) valporcentajedr2ingreso, " & _
                    "Coalesce(valporcentajedr3ingreso, 0) valporcentajedr3ingreso, " & _
                    "Coalesce(valporcentajedr4ingreso, 0) valporcentajedr4ingreso, " & _
                    "Coalesce(valporcentajedr5ingreso, 0) valporcentajedr5ingreso, " & _
                    "Coalesce(valporcentajedr1bimoneda, 0) valporcentajedr1bimoneda, " & _
                    "Coalesce(valporcentajedr2bimoneda, 0) valporcentajedr2bimoneda, " & _
                    "Coalesce(valporcentajedr3bimoneda, 0) valporcentajedr3bimoneda, " & _
                    "Coalesce(valporcentajedr4bimoneda, 0) valporcentajedr4bimoneda, " & _
                    "Coalesce(valporcentajedr5bimoneda, 0) valporcentajedr5bimoneda, " & _
                    "Coalesce(costobimoneda, 0) costobimoneda, " & _
                    "Coalesce(cupbimoneda, 0) cupbimoneda, " & _
                    "Coalesce(montoasignado, 0) montoasignado, " & _
                    "Coalesce(analisis21, '') analisis21, " & _
                    "Coalesce(analisis22, '') analisis22, " & _
                    "Coalesce(analisis23, '') analisis23, " & _
                    "Coalesce(analisis24, '') analisis24, " & _
                    "Coalesce(analisis25, '') analisis25, " & _
                    "Coalesce(analisis26, '') analisis26, " & _
                    "Coalesce(analisis27, '') analisis27, " & _
                    "Coalesce(analisis28, '') analisis28, " & _
                    "Coalesce(analisis29, '') analisis29, " & _
                    "Coalesce(analisis30, '') analisis30, " & _
                    "Coalesce(receta, '') receta, " & _
                    "Coalesce(cuotacontrato, 0) cuotacontrato, " & _
                    "Coalesce(secuenciakit, 0) secuenciakit, " & _
                    "Coalesce(iddoctodet, 0) Iddoctodet, " & _
                    "Coalesce(iddocto, 0) iddocto, " & _
                    "Coalesce(montoasignado, 0) montoasignado, " & _
                    "Coalesce(origeningreso, '') origeningreso, " & _
                    "Coalesce(origencodigo, '') origencodigo " & _
                      " FROM DOCUMENTOD  where empresa = @EMPRESA and tipodocto=@TIPODOCTO" & _
                         " and correlativo = @CORRELATIVO "
        ' Same three bound parameters as the header query; Correlativo is passed as a string.
        ds = LeerTabla(oConsulta, strSQL, "@EMPRESA", gEmpresa, "@TIPODOCTO", TipoDocto, "@CORRELATIVO", Correlativo)
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the document's documentp payment rows sorted by linea, with tiporegistro 'P'. Only
    ''' LineaTipo is coalesced (to 0), so other columns can hold DBNull, and the date columns keep
    ''' their native type instead of the dd/mm/yyyy text used by the header and line readers.
    ''' </summary>
    Public Function getPagoDocumento(ByVal TipoDocto As String, ByVal Correlativo As String) As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing

        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        strSQL = "SELECT 'P' 'TipoRegistro', Empresa ,TipoDocto,	Correlativo,Linea ,	CodigoPago,	TipoPago,FechaVcto,	Monto,	MontoIngreso,TipoDoctoPago,	NroDoctoPago, Cuenta,	MontoBimoneda,	AjusteBimoneda,	Entidad,NumAutoriza,CuentaPago,	FechaVctoTarjeta,PropietarioTarjeta,FechaVctoDocto,  RutComprador, RutGirador, MonedaPago, MontoPago, ParidadPago, ValorGenerico, coalesce(LineaTipo, 0) 'LineaTipo' " & _
                 " FROM   documentop WHERE  empresa = @EMPRESA AND tipodocto = @TIPODOCTO AND correlativo = @CORRELATIVO order by linea "
        ds = LeerTabla(oConsulta, strSQL, "@EMPRESA", gEmpresa, "@TIPODOCTO", TipoDocto, "@CORRELATIVO", Correlativo)
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the document's documentv rows sorted by orden, with tiporegistro 'V'. Every column
    ''' is coalesced, so callers see '' or 0 rather than DBNull.
    ''' </summary>
    Public Function getValoresDocumento(ByVal TipoDocto As String, ByVal Correlativo As String) As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing
        'Corregido select para reconocer nuevos campos v7.6
        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        strSQL = "SELECT 'V' tiporegistro, Coalesce(empresa, '')empresa,Coalesce( tipodocto, '')tipodocto,Coalesce(correlativo,0)correlativo,Coalesce(nombre,'')nombre, Coalesce(orden,0)orden,Coalesce(factor,0)factor,Coalesce(monto,0)monto,Coalesce(montoingreso,0)montoingreso,Coalesce(ajuste,0)ajuste, Coalesce(ajusteingreso,0)ajusteingreso,Coalesce( texto,'')texto,Coalesce( porcentaje,0)porcentaje,Coalesce(montobimoneda,0)montobimoneda, Coalesce(ajustebimoneda,0)ajustebimoneda FROM   documentov WHERE  empresa = @EMPRESA AND tipodocto = @TIPODOCTO AND correlativo = @CORRELATIVO order by orden "
        ds = LeerTabla(oConsulta, strSQL, "@EMPRESA", gEmpresa, "@TIPODOCTO", TipoDocto, "@CORRELATIVO", Correlativo)
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists each distinct sistema among the company's document types, ascending; DISTINCT
    ''' collapses repeats, and a NULL sistema would come back as a single row sorted first.
    ''' </summary>
    Public Function GetSistemas() As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing
        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        strSQL = "select distinct Sistema from tipodocumento where empresa='$EMPRESA$' order by sistema asc "
        strSQL = Replace(strSQL, "$EMPRESA$", TextoSQL(gEmpresa))
        oConsulta.Read(strSQL, ds)
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Lists the company's document types of one sistema that the current user may use, ascending
    ''' by type code.
    ''' </summary>
    Public Function GetTiposDocumento(ByVal Sistema As String) As DataTable
        Dim oConsulta As DraviFen.AccesoDatos.SQL = Nothing
        Dim strSQL As String
        Dim ds As DataTable = Nothing
        oConsulta = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oConsulta.ConnectionOpen(gStrConexion)
        Try
        ' The join keeps a type only if TipoDocumentoSeg has a row for this user or for '*' whose
        ' permisos starts with RW. There is no DISTINCT, so a type granted both to the user and to
        ' '*' is listed twice.
        strSQL = " select t.tipodocto from tipodocumento t inner join TipoDocumentoSeg s on t.empresa=s.empresa and t.TipoDocto=s.tipodocto and s.usr in ('$Usuario$','*') " & _
                 "  where t.empresa='$EMPRESA$' and t.sistema='$Sistema$' and left(permisos,2)='RW' order by t.tipodocto asc"
        strSQL = Replace(strSQL, "$EMPRESA$", TextoSQL(gEmpresa))
        strSQL = Replace(strSQL, "$Sistema$", TextoSQL(Sistema))
        strSQL = Replace(strSQL, "$Usuario$", TextoSQL(gUsuario))
        oConsulta.Read(strSQL, ds)
        oConsulta.ConnectionClose()
        oConsulta = Nothing
        Return ds
        Catch ex As Exception
            If oConsulta IsNot Nothing Then oConsulta.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal: A'B becomes A''B.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Runs a parameterised query on the caller's already open connection and returns the rows in a
    ''' new DataTable. The parameters arrive as a flat list of name/value pairs, and the caller
    ''' keeps ownership of the connection and must close it.
    ''' </summary>
    Private Function LeerTabla(ByVal oConsulta As DraviFen.AccesoDatos.SQL, ByVal strSQL As String, ByVal ParamArray parametros() As String) As DataTable
        Dim ds As New DataTable()
        ' Using disposes the command and the adapter but not the connection they use.
        Using cmd As New SqlClient.SqlCommand(strSQL, oConsulta.oConexion)
            cmd.CommandTimeout = gTimeOut
            ' Steps two at a time over name/value pairs: with six arguments i takes 0, 2 and 4,
            ' binding items 1, 3 and 5 as values. An odd trailing name with no value is never
            ' reached.
            For i As Integer = 0 To parametros.Length - 2 Step 2
                ' If(value, String.Empty) binds a Nothing value as an empty string, so the
                ' parameter always has a value.
                cmd.Parameters.AddWithValue(parametros(i), If(parametros(i + 1), String.Empty))
            Next
            Using da As New SqlClient.SqlDataAdapter(cmd)
                ' Fill on a connection that is already open leaves it open, which is why each
                ' caller closes it after LeerTabla returns.
                da.Fill(ds)
            End Using
        End Using
        Return ds
    End Function
End Class
