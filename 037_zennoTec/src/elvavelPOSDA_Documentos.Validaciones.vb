Option Compare Text

Imports System.Data.SqlClient
Imports System.Text

Imports ElvavelGeneral.ElvavelGeneral
Imports brimeMex
Imports welreLix


Partial Public Class elvavelPOSDA_Documentos



    ''' <summary>
    ''' Builds a comma-separated, quoted list of the product types allowed for document type
    ''' Tipodocto in the current company, ready to place in a SQL IN clause. Rows A and B give " 'A'
    ''' ,  'B'"; no rows or a failed query give "".
    ''' </summary>
    Public Function LoadTipoProductosPrevios(ByVal CONEXION As SqlConnection, ByVal Tipodocto As String) As String

        Dim clserror As New VSQL
        Dim tSql As String
        Dim TipoProducto As String



        Dim myrs As SqlDataReader
        Dim myQuery As New System.Text.StringBuilder
        TipoProducto = ""
        Dim hay As Boolean = False


        clserror.Open(CONEXION)
        clserror.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        tSql = "Select Tipoproducto " & _
               "From TipoDocumentoProd " & _
               "Where TipoDocto = '$TipoDoctoDestino$' And Empresa = '$Empresa$' "

        ' Option Compare Text makes Replace match without regard to case, so $EMPRESA$ and
        ' $TIPODOCTODESTINO$ fill the mixed-case markers in the template. Single quotes are
        ' doubled because the values sit inside quoted literals.
        tSql = Replace(tSql, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        tSql = Replace(tSql, "$TIPODOCTODESTINO$", Replace(Tipodocto, "'", "''"))

        myQuery.Append(tSql)
        clserror.tSql = myQuery.ToString()
        myrs = clserror.ExecuteSql


        If Not IsNothing(myrs) Then

            If myrs.Read = True Then

                ' The first row is already read. Each pass appends the current row and reads the
                ' next, adding the separator only when another row follows, so the list never ends
                ' with a comma.
                While hay = False


                    TipoProducto = TipoProducto & " '" & FuncGeneral.Sql2Vb(myrs("tipoproducto"), TypeName.String) & "'"
                    If myrs.Read = False Then
                        hay = True
                    Else
                        TipoProducto = TipoProducto & " , "
                    End If

                End While

                myrs.Close()

            Else
                myrs.Close()

            End If

        End If

        Return TipoProducto

    End Function

    ''' <summary>
    ''' True only when a price list row exists and FechaDocto falls inside its fec_inicio to
    ''' fec_final range, with both ends inclusive. A missing list or a failed query gives False, and
    ''' only the first matching row is checked.
    ''' </summary>
    Public Function ValidaVigenciaLisPrecio(ByVal CONEXION As SqlConnection, ByVal LisPrecio As String, ByVal FechaDocto As Date) As Boolean

        Dim clserror As New VSQL
        Dim tSql As String
        Dim fecapertura As Date
        Dim fecCierre As Date

        Dim myrs As SqlDataReader
        Dim myQuery As New System.Text.StringBuilder
        ValidaVigenciaLisPrecio = False

        clserror.Open(CONEXION)
        clserror.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        tSql = "Select fec_inicio,fec_final " & _
               "From listaprecio " & _
               "Where lisprecio = '$LisPrecio$' And Empresa = '$Empresa$' "

        tSql = Replace(tSql, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        tSql = Replace(tSql, "$LisPrecio$", Replace(LisPrecio, "'", "''"))

        myQuery.Append(tSql)
        clserror.tSql = myQuery.ToString()
        myrs = clserror.ExecuteSql

        If Not IsNothing(myrs) Then

            If myrs.Read = True Then
                fecapertura = FuncGeneral.Sql2Vb(myrs("fec_inicio"), TypeName.Date)
                fecCierre = FuncGeneral.Sql2Vb(myrs("fec_final"), TypeName.Date)
                If FechaDocto >= fecapertura And FechaDocto <= fecCierre Then
                    ValidaVigenciaLisPrecio = True
                End If
            End If
        End If
        If Not IsNothing(myrs) Then myrs.Close()

    End Function

    ''' <summary>
    ''' Looks up the price list of the origin document (ptipodocto, pcorrelativo) inside transaction
    ''' Trans, joining LISTAPRECIO to get the list's numeric id. Results go out through
    ''' Listaprecedente and Idlistaprecedente; when no row is found or the query fails, both are
    ''' left as passed and "" is returned.
    ''' </summary>
    Public Function LoadListaPrecioPrecedente(ByVal ptipodocto As String, ByVal pcorrelativo As Long, ByRef Listaprecedente As String, ByRef Idlistaprecedente As Long) As String

        Dim clserror As New VSQL
        Dim tSql As String

        Dim myrs As SqlDataReader
        Dim myQuery As New System.Text.StringBuilder
        Dim DsFacturar As New DataSet
        Dim hay As Boolean = False
        clserror.Open(Documento.ConexionGL, Trans)
        clserror.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        tSql = "Select D.listaprecio, LP.IDLISPRECIO " & _
                    "from Documento D, LISTAPRECIO LP  Where D.EMPRESA = LP.EMPRESA AND D.LISTAPRECIO=LP.LISPRECIO AND D.Empresa = '$Empresa$'  and D.TipoDocto = '$TipoDoctoOrigen$' and D.Correlativo = $CorrelativoOrigen$ "

        tSql = Replace(tSql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TypeName.String))
        tSql = Replace(tSql, "$TipoDoctoOrigen$", FuncGeneral.Vb2Sql(ptipodocto, TypeName.String))
        ' Correlativo is compared as a number in the WHERE clause, so it is formatted as a numeric
        ' value and not wrapped in quotes.
        tSql = Replace(tSql, "$CorrelativoOrigen$", FuncGeneral.Vb2Sql(pcorrelativo, TypeName.Double))

        myQuery.Append(tSql)
        clserror.tSql = myQuery.ToString()

        myrs = clserror.ExecuteSql
        hay = False

        If Not IsNothing(myrs) Then
            If myrs.Read = True Then
                Listaprecedente = FuncGeneral.Sql2Vb(myrs(0), TypeName.String)
                Idlistaprecedente = FuncGeneral.Sql2Vb(myrs(1), TypeName.Integer)
                myrs.Close()
                Return LoadListaPrecioPrecedente
            Else
                myrs.Close()
                Return ""
            End If
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Reads the price-list lines of one product for the lists in inLp that are already in force on
    ''' the document date, oldest first. The DataSet goes to ReturnDS, and the return value is
    ''' ReturnOk when there are rows, ReturnVac when there are none and ReturnErr when the query
    ''' failed.
    ''' </summary>
    Public Function LoadCadaImpuestoLP(ByVal inLp As String _
                                        , ByVal producto As String _
                                        , ByVal Tab_ImptosLP As Object _
                                        , ByRef TabImpto As Object _
                                        , ByVal Prod_Factor As Object _
                                        , ByVal Kmax As Long) As String
        Dim cls As New VSQL
        Dim ds As New DataSet
        Dim TSQL As String
        Dim myQuery As New System.Text.StringBuilder
        Dim hay As Boolean

        hay = False
        cls.Open(Documento.ConexionGL)
        cls.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        ' inLp arrives with a leading separator that Mid drops, so ",3,7" becomes "(3,7)" for the
        ' IN clause.
        inLp = "(" + Mid(inLp, 2) + ")"

        TSQL = "SELECT IdLisPrecio, Valor IFijo, PorcMaxDesc IPorc, Moneda" & " " _
             & "FROM ListaPrecioD" & " " _
             & "WHERE Empresa='$EMPRESA$'" & " " _
             & "and Producto='$Producto$'" & " " _
             & "and IdLisPrecio IN $INLP$" & " " _
             & "and '$FechaDoc$' >= fechavigencia" & " " _
             & "order by fechavigencia "

        TSQL = Replace(TSQL, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        TSQL = Replace(TSQL, "$Producto$", FuncGeneral.Vb2Sql(producto, TypeName.String))
        TSQL = Replace(TSQL, "$INLP$", inLp)
        ' Only lines whose fechavigencia is on or before Documento.Fecha qualify, and the ORDER BY
        ' puts the newest line in force last.
        TSQL = Replace(TSQL, "$FechaDoc$", FuncGeneral.Vb2Sql(Documento.Fecha, TypeName.Date))

        myQuery.Append(TSQL)
        cls.tSql = myQuery.ToString()
        ds = cls.GetDataSet()

        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                ReturnDS = ds
                LoadCadaImpuestoLP = ReturnOk
            Else
                ReturnDS = ds
                LoadCadaImpuestoLP = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadCadaImpuestoLP = ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Runs the same query as LoadCadaImpuestoLP but walks the rows with a reader. For each row, in
    ''' fechavigencia order, it scans TabImpto(1..Kmax) for the first entry whose list id equals the
    ''' row's IdLisPrecio and whose Prod_Factor is nonzero. The list id is looked up through
    ''' Tab_ImptosLP by the entry's idx. It then loads the row's rate, fixed amount and currency
    ''' into TabImpto_Struct.
    ''' </summary>
    Public Function LoadCadaImpuestoLP2(ByVal inLp As String _
                                        , ByVal producto As String _
                                        , ByVal Tab_ImptosLP As Object _
                                        , ByRef TabImpto As Object _
                                        , ByVal Prod_Factor As Object _
                                        , ByVal Kmax As Long) As String
        Dim cls As New VSQL
        Dim dr As SqlDataReader
        Dim TSQL As String
        Dim myQuery As New System.Text.StringBuilder
        Dim hay As Boolean
        Dim idx As Long
        Dim idxLP As Long
        Dim TabImpto_Struct As TabImpto_Type
        Dim i As Long

        hay = False
        cls.Open(Documento.ConexionGL)
        cls.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        inLp = "(" + Mid(inLp, 2) + ")"

        TSQL = "SELECT IdLisPrecio, Valor IFijo, PorcMaxDesc IPorc, Moneda" & " " _
             & "FROM ListaPrecioD" & " " _
             & "WHERE Empresa='$EMPRESA$'" & " " _
             & "and Producto='$Producto$'" & " " _
             & "and IdLisPrecio IN $INLP$" & " " _
             & "and '$FechaDoc$' >= fechavigencia" & " " _
             & "order by fechavigencia "

        TSQL = Replace(TSQL, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        TSQL = Replace(TSQL, "$Producto$", FuncGeneral.Vb2Sql(producto, TypeName.String))
        TSQL = Replace(TSQL, "$INLP$", inLp)
        TSQL = Replace(TSQL, "$FechaDoc$", FuncGeneral.Vb2Sql(Documento.Fecha, TypeName.Date))

        myQuery.Append(TSQL)
        cls.tSql = myQuery.ToString()
        dr = cls.ExecuteSql()

        If Not IsNothing(dr) Then
            If dr.Read() Then
                Do While hay = False
                    idxLP = FuncGeneral.Sql2Vb(dr("IdLisPrecio"), TypeName.Long)
                    For i = 1 To Kmax
                        idx = TabImpto(i).idx
                        If Tab_ImptosLP(idx) = idxLP And Prod_Factor(idx) <> 0 Then
                            TabImpto_Struct = TabImpto(i)
                            ' The discount percentage becomes a positive fraction, so an IPorc of
                            ' -19 or 19 both give a Tasa of 0.19.
                            TabImpto_Struct.Tasa = Math.Abs(FuncGeneral.Sql2Vb(dr("IPorc"), TypeName.Double) / 100.0)
                            TabImpto_Struct.FijoLP = FuncGeneral.Sql2Vb(dr("IFijo"), TypeName.Double)
                            TabImpto_Struct.MonedaLP = FuncGeneral.Sql2Vb(dr("Moneda"), TypeName.String)
                            ' Exit For stops at the first matching tax entry, so each row is
                            ' applied to at most one entry.
                            Exit For
                        End If
                    Next

                    If dr.Read() = False Then hay = True

                Loop

            End If
            dr.Close()
        End If

    End Function

    ''' <summary>
    ''' Passes the trimmed, quote-escaped code to stored procedure SP_DigitoVerificador inside Trans
    ''' and returns True when its DigitoVerificador column is non-empty. Every row is read and the
    ''' last one decides. With no rows or a failed call, the function keeps its default of False.
    ''' </summary>
    Public Function ValidaRut(ByVal lCodigo As String, ByVal conexion As SqlConnection) As Boolean
        Dim cls As New VSQL
        Dim ds As New DataSet
        Dim dr As SqlDataReader
        Dim TSQL As String
        Dim myQuery As New System.Text.StringBuilder
        Dim hay As Boolean
        Dim vec(20) As Int32
        Dim ErrMsg As String

        hay = False
        cls.Open(conexion, Trans)
        cls.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        TSQL = " EXEC SP_DigitoVerificador '" & Replace(Trim(lCodigo), "'", "''") & "'"

        myQuery.Append(TSQL)
        cls.tSql = myQuery.ToString()
        dr = cls.ExecuteSql(ErrMsg)

        If Not IsNothing(dr) AndAlso dr.Read = True Then

            Do While hay = False
                ValidaRut = Not (dr("DigitoVerificador").ToString() = "")

                If dr.Read = False Then
                    hay = True
                End If
            Loop

        End If
        If Not IsNothing(dr) Then dr.Close()
    End Function

    ''' <summary>
    ''' True only when the current company has a ctacte row for Documento.IdCtacte. Here the values
    ''' go in as SQL parameters rather than being spliced into the text, and any error text from
    ''' ExecuteSql is passed back through msgErr.
    ''' </summary>
    Public Function ValidaCtaCte(Optional ByRef msgErr As String = "") As Boolean

        Dim clserr As New VSQL
        Dim myrs As SqlDataReader
        Dim sqlQuery As New System.Text.StringBuilder

        clserr.Open(Documento.ConexionGL, Trans)
        clserr.ClearParameter()

        sqlQuery.Remove(0, sqlQuery.Length)

        Dim sql As String = " select codlegal from ctacte where empresa=@empresa and CTACTE = @ctacte"

        sqlQuery.Append(sql)
        clserr.tSql = sqlQuery.ToString()

        clserr.AddParameter("@empresa", FuncGeneral.Vb2Sql(Documento.Empresa, TypeName.String))
        clserr.AddParameter("@ctacte", FuncGeneral.Vb2Sql(Documento.IdCtacte, TypeName.String))

        myrs = clserr.ExecuteSql(msgErr)

        If Not IsNothing(myrs) Then
            If myrs.Read() Then
                myrs.Close()
                Return True
            Else
                myrs.Close()
                Return False
            End If
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Reads the first permission row of user Usr for component INGDOCTOPOS whose parametro
    ''' contains PermisoUsuario or DSL. It takes a discount limit from that row into PorcentajeDSL
    ''' and returns True only when Pass matches the user's stored password. No row or a failed query
    ''' gives False.
    ''' </summary>
    Public Function ValidaSupervisor(ByVal Usr As String, ByVal Pass As String, ByVal Nomseg As String, ByVal PermisoUsuario As String, ByRef PorcentajeDSL As Double) As Boolean
        Dim clserror As New VSQL
        Dim dr As SqlDataReader
        Dim tSql As String
        Dim PwdEncripta As String
        Dim PwdSupervisor As String
        Dim Parametros As String
        Dim ErrMsg As String

        Dim myQuery As New System.Text.StringBuilder
        clserror.Open(Documento.ConexionGL, Trans)
        clserror.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        tSql = _
            " Select p.usr usuario, u.pwd , p.parametro" & _
            " from $security$.seg_permiso p, " & _
            " $security$.Seg_usuario U" & _
            " where p.empresa = '$Empresa$' and " & _
            " p.sistema = 'Comercial' and p.tipo = 'P' and " & _
            " (p.parametro like '%$Super$%' or p.parametro like '%DSL%') " & _
            " and p.Empresa = u.Empresa" & _
            " And p.usr = u.usr " & _
            " and u.usr = '$Usr$' " & _
            " and p.componente = 'INGDOCTOPOS' "

        tSql = Replace(tSql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TypeName.String))
        tSql = Replace(tSql, "$Usr$", FuncGeneral.Vb2Sql(Usr, TypeName.String))
        tSql = Replace(tSql, "$Pass$", FuncGeneral.Vb2Sql(Pass, TypeName.String))
        tSql = Replace(tSql, "$security$", "security")
        tSql = Replace(tSql, "$Super$", FuncGeneral.Vb2Sql(PermisoUsuario, TypeName.String))

        myQuery.Append(tSql)
        clserror.tSql = myQuery.ToString()

        dr = clserror.ExecuteSql(ErrMsg)

        If Not IsNothing(dr) Then
            If dr.Read Then
                PwdSupervisor = Trim(FuncGeneral.Sql2Vb(dr("pwd"), TypeName.String))
                Parametros = Trim(FuncGeneral.Sql2Vb(dr("parametro"), TypeName.String))
                'tomo el porcentaje de descuento de todo lo que quede a la derecha del "DSL"
                Dim iposDSL As Integer = InStr(Parametros, "DSL", CompareMethod.Text)
                ' For example, parametro "SUPER,DSL15,X" gives iposDSL 7 and leaves "15,X" after
                ' DSL; the comma at position 3 cuts it to "15", so PorcentajeDSL becomes 15.
                ' Without a comma the whole remainder is used. A non-numeric piece gives 0, and a
                ' parametro with no DSL leaves PorcentajeDSL as the caller passed it.
                If iposDSL <> 0 Then
                    Dim istrPorcentajeDSL As String = Mid(Parametros, iposDSL + 3)
                    Dim iposComa As Integer = InStr(istrPorcentajeDSL, ",", CompareMethod.Text)
                    If iposComa = 0 Then
                        PorcentajeDSL = IIf(IsNumeric(Mid(istrPorcentajeDSL, 1, Len(istrPorcentajeDSL))), Mid(istrPorcentajeDSL, 1, Len(istrPorcentajeDSL)), 0)
                    Else
                        PorcentajeDSL = IIf(IsNumeric(Mid(istrPorcentajeDSL, 1, iposComa - 1)), Mid(istrPorcentajeDSL, 1, iposComa - 1), 0)
                    End If
                End If
                'verifica que el codigo encriptado sea el mismo que se ingreso
                If Mid(PwdSupervisor, 1, 1) = "~" Then
                    ' A stored password starting with "~" holds an encoded form after the marker,
                    ' so it is decoded with Desencripta before the comparison.
                    PwdEncripta = Desencripta(Mid(PwdSupervisor, 2))
                    ' The ordinal comparison keeps the password check case-sensitive, even though
                    ' Option Compare Text governs the file's = operator and Replace.
                    If String.Equals(PwdEncripta, Pass, StringComparison.Ordinal) Then
                        dr.Close()
                        Return True
                    End If
                Else
                    'si el codigo del supervisor es la misma que se ingreso
                    If String.Equals(PwdSupervisor, Pass, StringComparison.Ordinal) Then
                        dr.Close()
                        Return True
                    End If
                End If
                dr.Close()
                Return False
            Else
                dr.Close()
                Return False
            End If
        Else
            If Not IsNothing(dr) Then dr.Close()
            Return False
        End If

    End Function


    ''' <summary>
    ''' A blank location, or "PRINCIPAL" in any case, is accepted without a query. Any other
    ''' location must exist in Gen_Tabcod under the code type named by the Texto of warehouse
    ''' bodegaUbic, and a failed query counts as not found.
    ''' </summary>
    Public Function ValidaUbicacion(ByVal ubicacionB As String, ByVal bodegaUbic As String) As Boolean

        Dim clserror As New VSQL
        Dim dr As SqlDataReader
        Dim tSql As String

        Dim myQuery As New System.Text.StringBuilder
        Dim ErrMsg As String = ""

        ' Only the blank test trims, so a value such as " PRINCIPAL" with a leading space goes on
        ' to the query.
        If UCase(ubicacionB) = "PRINCIPAL" Or Trim(ubicacionB) = "" Then
            Return True
        Else
            clserror.Open(Documento.ConexionGL, Trans)

            clserror.ClearParameter()
            myQuery.Remove(0, myQuery.Length)

            tSql = "Select Ub.Codigo, Ub.Descripcion " & _
                            "From Gen_Tabcod Ub, Gen_tabcod Bod where " & _
                            "Ub.empresa = '$Empresa$' And Ub.Empresa = Bod.Empresa and " & _
                            "Bod.Codigo = '$Bodega$' and " & _
                            "ub.Tipo = Bod.Texto and " & _
                            "ub.codigo = '$Ubicacion$'"

            tSql = Replace(tSql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TypeName.String))
            tSql = Replace(tSql, "$Ubicacion$", FuncGeneral.Vb2Sql(ubicacionB, TypeName.String))
            tSql = Replace(tSql, "$Bodega$", FuncGeneral.Vb2Sql(bodegaUbic, TypeName.String))


            myQuery.Append(tSql)
            clserror.tSql = myQuery.ToString()


            dr = clserror.ExecuteSql(ErrMsg)
            If Not IsNothing(dr) Then
                If dr.Read Then
                    dr.Close()
                    Return True
                Else
                    dr.Close()
                    Return False
                End If
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Prices the product for quantity CantReal using the tiers in listapreciot for recipe
    ''' RecetaTramo under list idListaPrecio, joined to the product's price row for the given
    ''' vigencia date. When the query yields 0, returns no row or fails, the list price PrecioLP is
    ''' returned instead.
    ''' </summary>
    Public Function LisPrecioObtieneTramo(ByVal producto As String, ByVal idListaPrecio As Integer, ByVal RecetaTramo As String, ByVal CantReal As Double, ByVal PrecioLP As Double, ByVal sFechaVigenciaLp As Date) As Double

        Dim cls As New VSQL
        Dim dr As SqlDataReader
        Dim myQuery As New System.Text.StringBuilder
        Dim ErrMsg As String = ""
        Dim tSql As String
        Dim vTramo As Double = 0
        cls.Open(Documento.ConexionGL, Trans)

        cls.ClearParameter()
        myQuery.Remove(0, myQuery.Length)

        ' Each tier price is valor*(1+porcentaje/100). For subtype T, the result is the average of
        ' the tier prices weighted by the quantity each tier covers: min(CantReal, TFinal) minus
        ' the previous tier's end. The last tier's end stretches to CantReal, and a total covered
        ' quantity of 0 divides by 1. For example, valor 100 with tiers 1-10 at 0% and 11-20 at
        ' 10% and CantReal 15 gives (100*10 + 110*5)/15 = 103.33. Subtype D keeps only the tier
        ' holding CantReal.
        tSql = "SELECT CASE " & _
               "WHEN Max(lt.subtipo) = 'T' THEN Sum(( ld.valor * ( 1 - ( lt.porcentaje / 100.0 ) * -1 ) ) * ( ( case when lt.cantparcial < lt.tfinal then $CantReal$ else lt.cantparcial end ) - lt.tfinalanterior )) / CASE WHEN Sum( ( case when lt.cantparcial < lt.tfinal then $CantReal$ else lt.cantparcial end ) - lt.tfinalanterior) = 0 THEN 1 ELSE Sum( ( case when lt.cantparcial < lt.tfinal then $CantReal$ else lt.cantparcial end ) - lt.tfinalanterior) END" & _
               " Else Sum ((ld.Valor * (1 - (lt.Porcentaje / 100.0) * -1))) End" & _
               " FROM listapreciod ld" & _
               " LEFT JOIN (SELECT l.idlisprecio, l.receta, l.subtipo, l.tinicial, CASE WHEN l.tfinal = x.final THEN ( CASE WHEN $CantReal$ > l.tfinal THEN $CantReal$ Else l.tfinal END ) Else l.tfinal End 'TFinal', l.porcentaje, CASE WHEN $CantReal$ > l.tfinal THEN l.tfinal ELSE $CantReal$ End 'CantParcial', Coalesce((SELECT Max(tfinal) " & _
               "From listapreciot " & _
               "WHERE  empresa = '$Empresa$' " & _
               "AND idlisprecio = $IdLisPrecio$ " & _
               "AND receta = '$RecetaTramo$' " & _
               "AND tfinal < l.tinicial), 0) 'TFinalAnterior' " & _
               "FROM listapreciot l, " & _
               "(SELECT Max(tfinal) 'final' From listapreciot WHERE  empresa = '$Empresa$' AND idlisprecio = $IdLisPrecio$ AND receta = '$RecetaTramo$') x " & _
               "WHERE  l.empresa = '$Empresa$' " & _
               "AND l.idlisprecio = $IdLisPrecio$ " & _
               "AND l.receta = '$RecetaTramo$' " & _
               "AND ( ( l.subtipo = 'T' " & _
               "AND $CantReal$ >= l.tinicial ) " & _
               "OR ( l.subtipo = 'D' " & _
               "AND $CantReal$ BETWEEN l.tinicial AND CASE WHEN l.tfinal = x.final THEN ( CASE WHEN $CantReal$ > l.tfinal THEN $CantReal$ Else l.tfinal END ) Else l.tfinal END ) )) lt" & _
               " ON ld.idlisprecio = lt.idlisprecio" & _
               " AND ld.tipotramodif = lt.receta" & _
               " WHERE  ld.empresa = '$Empresa$' AND ld.idlisprecio = $IdLisPrecio$ AND ld.producto = '$Producto$' AND ld.fechavigencia = '$FechaVigencia$'"

        tSql = Replace(tSql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TypeName.String))
        tSql = Replace(tSql, "$IdLisPrecio$", FuncGeneral.Vb2Sql(idListaPrecio, TypeName.Integer))
        tSql = Replace(tSql, "$RecetaTramo$", FuncGeneral.Vb2Sql(RecetaTramo, TypeName.String))
        ' CantReal appears many times in the template, and Replace fills every occurrence, as it
        ' does for the other markers.
        tSql = Replace(tSql, "$CantReal$", FuncGeneral.Vb2Sql(CantReal, TypeName.Double))
        tSql = Replace(tSql, "$Producto$", FuncGeneral.Vb2Sql(producto, TypeName.String))
        tSql = Replace(tSql, "$FechaVigencia$", FuncGeneral.Vb2Sql(sFechaVigenciaLp, TypeName.Date))

        myQuery.Append(tSql)
        cls.tSql = myQuery.ToString()

        dr = cls.ExecuteSql(ErrMsg)

        If Not IsNothing(dr) Then

            If dr.Read() = True Then

                vTramo = FuncGeneral.Sql2Vb(dr(0), TypeName.Decimal)

                If vTramo = 0 Then
                    vTramo = PrecioLP
                End If

                dr.Close()

            Else
                vTramo = PrecioLP
                dr.Close()
            End If
        Else
            vTramo = PrecioLP

        End If

        Return vTramo

    End Function

    ''' <summary>
    ''' Decodes the string two characters at a time, because i is also advanced inside the loop.
    ''' Each pass reads an offset character at i-1 and a data character at i. It emits Chr of the
    ''' data code, minus (offset code - 33), minus i/2. For example, at i=2 with "#" (35) and "e"
    ''' (101), 101 - 2 - 1 = 98 gives "b".
    ''' </summary>
    Public Function Desencripta(ByVal sPas As Object) As String
        On Error GoTo Errores

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sRet As String

        For i = 1 To Len(sPas)
            i = i + 1
            j = Asc(Mid(sPas, i - 1, 1)) - 33
            k = Asc(Mid(sPas, i, 1))
            ' i is always even here (2, 4, 6...), so i/2 is a whole number and the position shift
            ' grows by one for each pair.
            k = k - j - i / 2
            Desencripta = Desencripta & Chr(k)
        Next

        Exit Function
' Any runtime error, such as a negative code reaching Chr, jumps here and returns sRet instead of
' the characters built so far.
Errores:
        Return sRet
    End Function

End Class
