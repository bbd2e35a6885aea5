' Reads a document's payment lines, formula values and kit rows, the tax price lists, and a
' supplier's payment condition into datasets for the POS document class. Each loader opens a VSQL
' or SQL helper on Me.Documento.ConexionGL with Me.Trans, fills a query template by replacing
' $Name$ placeholders, and runs GetDataSet. Rows come back through the shared ReturnDS field, not
' the return value, so a caller must read ReturnDS before another loader overwrites it. The Char
' loaders return ReturnOk for rows, ReturnVac for an empty dataset and ReturnErr when no dataset
' came back. Option Compare Text makes the text comparisons here ignore case.
Option Compare Text

Imports brimeMex.brimeMex
Imports welreLix
Imports elvavelDTEGeneral
Imports ElvavelGeneral
Imports System.Text
Imports System.Math
Imports System.Collections.Generic
Imports System.Data.SqlClient.SqlConnection


Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Fetches the documentod rows of the given document (KTipodocto and KCorrelativo, not the
    ''' current Documento's own type and number) that have a negative secuencia, receta equal to
    ''' KProducto and the given secuenciakit.
    ''' </summary>
    Public Function LoadPreviosKV(ByVal KProducto As String, ByVal KSecuenciaKit As Integer, ByVal KTipodocto As String, ByVal KCorrelativo As Double, ByVal ConservaValores As Boolean) As Char
        Dim tSQL As String
        Dim VSQL As New VSQL
        Dim SBSql As New StringBuilder
        Dim winDSDoc As New DataSet

        ' Each loader opens its own helper on the document's connection and Me.Trans, with cleared
        ' parameters and an empty builder. Values are written into the SQL text itself, not bound
        ' as parameters.
        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = "Select *" &
               " from documentod" &
               " where empresa='$Empresa$'" &
               " and tipodocto='$KTipodocto$'" &
               " and correlativo=$KCorrelativo$" &
               " and secuencia<0 and receta='$KReceta$' and secuenciakit=$KSecuenciaKit$"
        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$KTipodocto$", Me.FuncGeneral.Vb2Sql(KTipodocto, 8), , , CompareMethod.Text)
        ' The placeholder is written $kCorrelativo$ while the template has $KCorrelativo$; it
        ' still matches because CompareMethod.Text makes Replace ignore case.
        tSQL = Replace(tSQL, "$kCorrelativo$", Me.FuncGeneral.Vb2Sql(KCorrelativo, 5), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$KSecuenciaKit$", KSecuenciaKit, , , CompareMethod.Text)
        ' KProducto goes in with its single quotes doubled by hand, and KSecuenciaKit is inserted
        ' as a plain number.
        tSQL = Replace(tSQL, "$KReceta$", Replace(KProducto, "'", "''"), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet

        ' An empty dataset is still stored in ReturnDS, so callers get the table's columns with
        ' ReturnVac. No dataset at all clears ReturnDS and gives ReturnErr.
        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadPreviosKV = ReturnOk
            Else
                ReturnDS = winDSDoc
                LoadPreviosKV = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadPreviosKV = ReturnErr
        End If

    End Function


    ''' <summary>
    ''' Loads the current document's DocumentoP lines whose codigopago is in the comma-separated
    ''' list tipo, ordered by Linea. Because tipo goes through ListaSqlTexto, its codes may be given
    ''' bare or already quoted.
    ''' </summary>
    Public Function LoadPagos(ByVal tipo As String) As Char
        Dim tSQL As String, VSQL As New VSQL, SBSql As New StringBuilder, winDSDoc As New DataSet

        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = " SELECT *  FROM DocumentoP " &
               " WHERE Empresa = '$Empresa$'" &
               " and TipoDocto = '$TipoDocto$'" &
               " and Correlativo = $Correlativo$ " &
               " and codigopago in ($CodigoPago$)" &
               " ORDER BY Linea "
        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Me.Documento.TipoDocto, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Me.Documento.Correlativo, 5), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$CodigoPago$", ListaSqlTexto(tipo), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet

        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadPagos = ReturnOk
            Else
                ReturnDS = winDSDoc
                LoadPagos = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadPagos = ReturnErr
        End If


    End Function

    ''' <summary>
    ''' Turns a comma-separated list into a quoted SQL list. Each item is trimmed. An item wrapped
    ''' in single quotes loses the wrapper and has doubled quotes undone, then every quote is
    ''' doubled again and the item rewrapped, so bare and quoted items give the same output.
    ''' Example: EF, 'CH','O''K' gives 'EF','CH','O''K'. An empty item between commas becomes ''.
    ''' Null or empty input returns an empty string.
    ''' </summary>
    Private Shared Function ListaSqlTexto(ByVal lista As String) As String
        If String.IsNullOrEmpty(lista) Then Return ""
        Dim items As New List(Of String)
        For Each item As String In lista.Split(","c)
            Dim valor As String = item.Trim()
            ' The length check stops a lone quote character from being read as a wrapped empty
            ' value; it is escaped as a literal quote instead.
            If valor.Length >= 2 AndAlso valor.StartsWith("'") AndAlso valor.EndsWith("'") Then
                valor = valor.Substring(1, valor.Length - 2).Replace("''", "'")
            End If
            items.Add("'" & valor.Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function

    ''' <summary>
    ''' Loads the DocumentoP lines of several documents at once, one per row of dt, which must have
    ''' Correlativo and Tipodocto columns. All numbers go into one IN list under a single type,
    ''' ordered by Linea across the documents.
    ''' </summary>
    Public Function LoadPagosPendientes(ByVal dt As DataTable) As Char
        Dim tSQL As String, VSQL As New VSQL, SBSql As New StringBuilder, winDSDoc As New DataSet

        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = " SELECT *  FROM DocumentoP " &
               " WHERE Empresa = '$Empresa$'" &
               " and TipoDocto = '$TipoDocto$'" &
               " and Correlativo in ($Correlativo$) " &
               " ORDER BY Linea "

        Dim KCorrelativo As String
        Dim KTipoDocto As String
        KCorrelativo = ""
        KTipoDocto = ""
        ' Every row adds its Correlativo to the list. TipoDocto is overwritten on each pass, so
        ' only the last row's type is used. An empty table leaves the type empty and the list as NULL.
        For Each dr As DataRow In dt.Rows
            KCorrelativo = KCorrelativo & dr("Correlativo") & ","
            KTipoDocto = dr("Tipodocto")
        Next
        If KCorrelativo <> "" Then
            ' Drops the trailing comma. For example, rows with Correlativo 10 and 11 build 10,11
            ' plus a comma, and this cuts it to 10,11.
            KCorrelativo = Left(Trim(KCorrelativo), KCorrelativo.Length - 1)
        Else
            KCorrelativo = "NULL"
        End If


        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(KTipoDocto, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$Correlativo$", Me.FuncGeneral.Vb2Sql(KCorrelativo, 8), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet

        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadPagosPendientes = ReturnOk
            Else
                ReturnDS = winDSDoc
                LoadPagosPendientes = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadPagosPendientes = ReturnErr
        End If


    End Function


    ''' <summary>
    ''' Looks up the payment condition and executive of a supplier account (tipoctacte Proveedor) in
    ''' CtaCte and returns the condition. Ejecutivo is written only when a row is found, otherwise
    ''' it keeps its incoming value. The result is empty when no account matches, the query fails or
    ''' CondPago is null, since DBNull converts to an empty string.
    ''' </summary>
    Public Function LoadPagosPendientesOC(ByVal CtaCte As String, ByRef Ejecutivo As String) As String
        Dim tSQL As String, VSQL As New VSQL, SBSql As New StringBuilder, winDSDoc As New DataSet
        Dim CondPagoRet As String = ""
        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = " SELECT CondPago, Ejecutivo " &
               " FROM CtaCte " &
               " WHERE Empresa = '$Empresa$'" &
               " and ctacte='$ctacte$'" &
               " and tipoctacte='Proveedor' "

        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$ctacte$", Me.FuncGeneral.Vb2Sql(CtaCte, 8), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet
        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ' Only the first row is read if several accounts match.
                CondPagoRet = winDSDoc.Tables(0).Rows(0).Item("CondPago").ToString
                Ejecutivo = winDSDoc.Tables(0).Rows(0).Item("Ejecutivo").ToString
            End If
        End If
        ' Only when a condition was found is ReturnDS set, to DocumentoP's columns with no rows
        ' (top 0). Otherwise ReturnDS keeps whatever an earlier loader left there.
        If CondPagoRet <> "" Then
            VSQL.ClearParameter()
            SBSql.Remove(0, SBSql.Length)
            tSQL = " SELECT top 0 *" &
                   " from DocumentoP "
            SBSql.Append(tSQL)
            VSQL.tSql = SBSql.ToString
            'Ver el agregando por el adaptador
            winDSDoc = VSQL.GetDataSet
            ReturnDS = winDSDoc
        End If
        Return CondPagoRet
    End Function

    ''' <summary>
    ''' Finds the tax price lists, named IMPUESTO. plus at least one more character; the prefix is
    ''' nine characters, so LEN &gt; 9 leaves out a list named just the prefix. It tries the lists
    ''' linked to the document's caja through Cajas_lprecio first, and falls back to every such list
    ''' of the company only when that returns no rows. It uses the SQL helper rather than VSQL.
    ''' </summary>
    Public Function LoadImpuestosLP() As Char
        Dim tSQL As String, SQL As New SQL, SBSql As New StringBuilder, winDSDoc As New DataSet, wDSLP As New DataSet

        SQL.Open(Me.Documento.ConexionGL, Me.Trans)

        SQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = "SELECT lp.* FROM Cajas_lprecio c , listaprecio Lp " &
            " WHERE c.empresa = '$EMPRESA$' " &
            " and c.caja= '$Caja$' and c.listaprecio = lp.lisprecio and c.empresa = lp.empresa " &
            " and left(LP.lisprecio,9) = 'IMPUESTO.' AND LEN(LP.LISPRECIO) > 9" &
            " ORDER BY listaprecio "
        ' $EMPRESA$ in the template still matches $Empresa$ here because the replacement ignores
        ' case.
        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$Caja$", Me.FuncGeneral.Vb2Sql(Me.Documento.caja, 8), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        SQL.tSql = SBSql.ToString

        winDSDoc = SQL.GetDataSet
        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadImpuestosLP = ReturnOk
                ' Leaving here skips the fallback once lists for the caja are found.
                Exit Function
            Else
                SQL.ClearParameter()
                SBSql.Remove(0, SBSql.Length)
                ' Ordering by LisPrecio, then Fec_Inicio, keeps the rows of one list together and
                ' sorted by Fec_Inicio.
                tSQL = " SELECT * FROM ListaPrecio " &
                       " WHERE Empresa='$EMPRESA$'" &
                       " and left(lisprecio,9) = 'IMPUESTO.' AND LEN(LISPRECIO) > 9 " &
                       " ORDER BY LisPrecio, Fec_Inicio"
                tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
                tSQL = Replace(tSQL, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Me.Documento.caja, 8), , , CompareMethod.Text)
                SBSql.Append(tSQL)
                SQL.tSql = SBSql.ToString

                winDSDoc = SQL.GetDataSet
                If Not IsNothing(winDSDoc) Then
                    ' If the fallback also returns no rows, ReturnDS gets the empty dataset and the
                    ' function returns ReturnVac.
                    If winDSDoc.Tables(0).Rows.Count > 0 Then
                        ReturnDS = winDSDoc
                        LoadImpuestosLP = ReturnOk
                    Else
                        ReturnDS = winDSDoc
                        LoadImpuestosLP = ReturnVac
                    End If
                Else
                    ReturnDS = Nothing
                    LoadImpuestosLP = ReturnErr
                End If
            End If
        Else
            ' A failed first query returns ReturnErr without trying the fallback.
            ReturnDS = Nothing
            LoadImpuestosLP = ReturnErr
        End If


    End Function


    ''' <summary>
    ''' Loads the current document's DocumentoV formula values and adds DistDescGlobal from
    ''' tipodocumentoformula. The inner join on empresa, tipodocto and nombre drops any value whose
    ''' name has no formula row for that document type. The result is ordered by formula name.
    ''' </summary>
    Public Function LoadFormulas() As Char
        Dim tSQL As String, VSQL As New VSQL, SBSql As New StringBuilder, winDSDoc As New DataSet

        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)

        tSQL = "SELECT v.*, t.DistDescGlobal" &
               " FROM DocumentoV v" &
               " INNER JOIN tipodocumentoformula t ON v.empresa=t.empresa AND v.tipodocto=t.tipodocto and v.nombre = t.nombre" &
               " WHERE v.Empresa = '$Empresa$'" &
               " and v.TipoDocto = '$TipoDocto$'" &
               " and v.Correlativo = $Correlativo$" &
               " ORDER BY v.Nombre "

        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Me.Documento.TipoDocto, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Me.Documento.Correlativo, 5), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet

        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadFormulas = ReturnOk
            Else
                ReturnDS = winDSDoc
                LoadFormulas = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadFormulas = ReturnErr
        End If


    End Function
    ''' <summary>
    ''' Multi-document form of LoadFormulas. It takes the document numbers from the rows of dt and
    ''' returns their formula values together, ordered by Nombre, so values of different documents
    ''' that share a name sit next to each other.
    ''' </summary>
    Public Function LoadFormulasPendientes(ByVal dt As DataTable) As Char
        Dim tSQL As String, VSQL As New VSQL, SBSql As New StringBuilder, winDSDoc As New DataSet

        VSQL.Open(Me.Documento.ConexionGL, Me.Trans)

        VSQL.ClearParameter()
        SBSql.Remove(0, SBSql.Length)
        tSQL = "SELECT v.*, t.DistDescGlobal" &
               " FROM DocumentoV v" &
               " INNER JOIN tipodocumentoformula t ON v.empresa=t.empresa AND v.tipodocto=t.tipodocto and v.nombre = t.nombre" &
               " WHERE v.Empresa = '$Empresa$'" &
               " and v.TipoDocto = '$TipoDocto$'" &
               " and v.Correlativo in ($Correlativo$)" &
               " ORDER BY v.Nombre "

        ' Empresa is filled before the loop; each placeholder is replaced on its own, so the order
        ' of the replacements does not change the query.
        tSQL = Replace(tSQL, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8), , , CompareMethod.Text)
        Dim KCorrelativo As String
        Dim KTipoDocto As String
        KCorrelativo = ""
        KTipoDocto = ""
        ' Same list building as LoadPagosPendientes: the type comes from the last row, and an
        ' empty table leaves the type empty and the list as NULL.
        For Each dr As DataRow In dt.Rows
            KCorrelativo = KCorrelativo & dr("Correlativo") & ","
            KTipoDocto = dr("Tipodocto")
        Next
        If KCorrelativo <> "" Then
            ' Unlike LoadPagosPendientes there is no Trim here; this only removes the trailing
            ' comma.
            KCorrelativo = Left(KCorrelativo, KCorrelativo.Length - 1)
        Else
            KCorrelativo = "NULL"
        End If
        tSQL = Replace(tSQL, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(KTipoDocto, 8), , , CompareMethod.Text)
        tSQL = Replace(tSQL, "$Correlativo$", Me.FuncGeneral.Vb2Sql(KCorrelativo, 8), , , CompareMethod.Text)
        SBSql.Append(tSQL)
        VSQL.tSql = SBSql.ToString

        'Ver el agregando por el adaptador
        winDSDoc = VSQL.GetDataSet

        If Not IsNothing(winDSDoc) Then
            If winDSDoc.Tables(0).Rows.Count > 0 Then
                ReturnDS = winDSDoc
                LoadFormulasPendientes = ReturnOk
            Else
                ReturnDS = winDSDoc
                LoadFormulasPendientes = ReturnVac
            End If
        Else
            ReturnDS = Nothing
            LoadFormulasPendientes = ReturnErr
        End If


    End Function

End Class
