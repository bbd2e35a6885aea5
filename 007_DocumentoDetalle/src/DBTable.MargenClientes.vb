Partial Public Class DBTable

    ''' <summary>
    ''' Column identifiers numbered 1 to 42 with no gaps, in declaration order, so each member's
    ''' value also gives its position in that order.
    ''' </summary>
    Public Enum fhc_Columns

        fhc_Periodo = 1
        fhc_Periodof = 2
        fhc_Producto = 3
        fhc_ClaseDocto = 4
        fhc_TipoDocto = 5
        fhc_CliProv = 6
        fhc_ClaseFol = 7
        fhc_NroDoctoIni = 8
        fhc_NroDoctoFin = 9
        fhc_FechaFin = 10
        fhc_FechaIni = 11
        fhc_TipoProd = 12
        fhc_Cliente = 13
        fhc_Proveedor = 14
        fhc_ProdIni = 15
        fhc_ProdFin = 16
        fhc_DoctoPropio = 17
        fhc_CliIni = 18
        fhc_CliFin = 19
        fhc_ProvIni = 20
        fhc_ProvFin = 21
        fhc_CcostoIni = 22
        fhc_CcostoFin = 23
        fhc_VendIni = 24
        fhc_VendFin = 25
        fhc_CompraIni = 26
        fhc_CompraFin = 27
        fhc_LocalIni = 28
        fhc_LocalFin = 29
        fhc_ZonaIni = 30
        fhc_ZonaFin = 31
        fhc_CFGColocaTipodocto = 32
        fhc_AnalIni = 33
        fhc_CondicionA = 34
        fhc_CondicionB = 35
        fhc_ConceptoA = 36
        fhc_ConceptoB = 37
        fhc_ValorA = 38
        fhc_ValorB = 39
        fhc_Logico = 40
        fhc_TipoCtacte = 41
        fhc_Vigencia = 42

        ''' <summary>
        ''' Aliases the highest member, so it equals 42; any member added after fhc_Vigencia leaves
        ''' this maximum behind unless the alias is moved to the new last member.
        ''' </summary>
        fhc_SysMaxColumns = CInt(fhc_Vigencia)
    End Enum

    ''' <summary>
    ''' Returns the text of a per-client sales margin query and does not execute it. The text is
    ''' built in stages: select list, joins and base filters, optional filters chosen by the Eti
    ''' flags, placeholder substitution, then GROUP BY, HAVING and ORDER BY. The $PeriodoIni$,
    ''' $PeriodoFin$ and $ClaseDocto$ tokens are never replaced in this method, so they remain in
    ''' the returned text.
    ''' </summary>
    Public Function Select_Reportemargen() As String
        Dim sSql As String

        sSql = "Select "

        ' A non-empty AnalIni is spliced in unescaped as a column expression and is also added to
        ' the GROUP BY below, which keeps the aggregate query valid. An empty AnalIni yields a
        ' constant Atributo column instead.
        If AnalIni <> "" Then
            sSql = sSql & "$AnalIni$ as Atributo,"
        Else
            sSql = sSql & "'$AnalIni$ ' as Atributo,"
        End If
        ' For NCR (v) documents, cantidad and costo_margen become 0 when the type has
        ' factorinventario 0, a non-zero factormonto and no tipodocumentorel row in either
        ' direction; otherwise they are signed by factormonto. Kit products take their cost from
        ' the COSTOPRODKIT function. For porc_Margen with precioajustado 10, cantidad 3, cup 6,
        ' factormonto 1 and total 30, the result is (30 - 18) / 30 * 100 = 40; a zero total sum
        ' divides by 1 instead. $idctacte$ is filled in near the end.
        sSql = sSql & " dd.producto, pr.glosa,$idctacte$, d.vendedor,  " & _
                " (case when t.clase ='NCR (v)' then (case when t.factorinventario=0 and t.factormonto <> 0  and " & _
                " (select count(*)from tipodocumentorel where empresa=d.empresa and tipodoctodestino=dd.tipodocto " & _
                " and tipodoctoorigen<>'*')=0 and (select count(*) from tipodocumentorel where empresa = d.empresa and" & _
                " tipodoctoorigen = dd.tipodocto  and tipodoctodestino<> '*')=0  then 0 else sum(dd.cantidad)*T.factormonto end)" & _
                "else Sum(dd.cantidad)*T.factormonto end)as cantidad,   " & _
                "sum((dd.neto) * t.factormonto) as precio_costo,   " & _
                "case when pr.kitvirtual = 'S' then $USRRALTAREN$.COSTOPRODKIT(dd.empresa, dd.tipodocto,dd.correlativo, dd.producto ) " & _
                " else(case when t.clase ='NCR (v)' then (case when t.factorinventario=0 and t.factormonto <> 0 " & _
                " and (select count(*)from tipodocumentorel  " & _
                " where empresa=d.empresa and tipodoctodestino=dd.tipodocto and tipodoctoorigen<>'*')=0 and " & _
                "(select count(*) from tipodocumentorel where empresa = d.empresa and " & _
                " tipodoctoorigen = dd.tipodocto and tipodoctodestino<> '*')=0 " & _
                " then 0 else sum(cantidad*dd.costo*t.factormonto) end)else sum(cantidad*dd.costo*t.factormonto) end) end as costo_margen , " & _
                " sum( ((dd.precio * cantidad) * t.factormonto) + ((dd.precioajustado-dd.precio)* cantidad * t.factormonto) ) as Margen, " & _
                "((sum((dd.precioajustado * cantidad) * t.factormonto) - sum(cantidad * dd.cup * t.factormonto)) / " & _
                "case when sum(dd.total * t.factormonto) = 0 then 1 else  sum(dd.total * t.factormonto) End  ) * 100 as porc_Margen," & _
                " c.razonsocial ,  /* sum((dd.precioajustado-dd.precio)*dd.cantidad )*/ " & _
                "sum((((dd.precioajustado - dd.precio)*dd.cantidad) + (dd.subtotal - dd.total))* t.factormonto ) as descuento, " & _
                " d.Empresa, TipoProducto, Pr.Familia, Pr.SubFamilia, Pr.Tipo, Pr.SubTipo, Pr.Procedencia, " & _
                "d.Bodega, d.Bodega2, d.analisis as 'Documento.analisis' ,d.AnalisisE1 as 'Documento.AnalisisE1', " & _
                "d.AnalisisE2 as 'Documento.AnalisisE2', d.AnalisisE3 as 'Documento.AnalisisE3', " & _
                "d.AnalisisE4 as 'Documento.AnalisisE4', dd.analisis1 as 'Prod.Analisis1', dd.analisis2 as 'Prod.Analisis2', " & _
                "dd.analisis3 as 'Prod.Analisis3', dd.analisis4 as 'Prod.Analisis4', dd.analisis5 as 'Prod.Analisis5', " & _
                "dd.analisis6 as 'Prod.Analisis6', dd.analisis7 as 'Prod.Analisis7', " & _
                "dd.analisis8 as 'Prod.Analisis8', dd.analisis9 as 'Prod.Analisis9', " & _
                "dd.analisis10 as 'Prod.Analisis10' , dd.precio  , " & _
                "CASE WHEN t.imptoincluido = 'S' THEN " & _
                    "Sum(( ( ( dd.subtotal - RALTAREN.Impprod(dd.empresa, dd.producto, d.moneda, dd.subtotal) ) + dd.total ) - dd.subtotal ) * t.factormonto) " & _
                "ELSE " & _
                    "Sum(( dd.total - dd.subtotal ) * t.factormonto) " & _
                "END   descuentoGlobal, " & _
      "pr.unidadalt as 'Prod.UnidadAlt', pr.FactorAlt as 'Prod.FactorAlt' , pr.unidad as  'Prod.Unidad' " & _
                " From documentod dd, tipodocumento t , documento d , producto pr, cTACTE C "
        ' Only the four sales classes with a non-zero factormonto are read, and documents whose
        ' vigencia is 'A' are dropped.
        sSql = sSql & " Where t.empresa = '$Empresa$' And (t.Clase = 'Factura (v)' or t.Clase = 'NDB (v)' or t.Clase = 'NCR (v)' or t.Clase = 'Boleta (v)' ) and t.factormonto <> 0 " & _
              " and t.clase not in ('Apertura (i)', 'Cierre (i)') " & _
              "And d.Empresa = T.Empresa " & _
              "and d.tipodocto = t.tipodocto  and d.vigencia <> 'A'   "
        ' Detail lines are tied to their header through the three-part key empresa, tipodocto,
        ' correlativo.
        sSql = sSql & " and dd.empresa = d.empresa and dd.tipodocto = d.tipodocto and dd.correlativo = d.correlativo"
        ' The line-date range applies only outside period mode; below, both dates are written
        ' day-first as dd/MM/yyyy literals.
        If Not EtiPeriodo Then
            sSql = sSql & " and dd.fecha >= '$FechaIni$' and dd.fecha <= '$FechaFin$'"
        End If
        sSql = sSql & " and pr.empresa = dd.empresa " & _
            "and pr.producto=dd.producto "

        ' The token is replaced further down with the text returned by DecodeFiltroA(False).
        sSql = sSql & " $FiltroA$ "
        ' This is an inner join to accounts of type CLIENTE, so documents whose idctacte has no
        ' matching client row do not appear in the report.
        sSql = sSql & " and c.empresa = d.empresa and c.ctacte = d.idctacte and c.tipoctacte = 'CLIENTE' "
        ' The class filter needs both the flag and a non-empty ClaseDocto.
        If EtiClases And ClaseDocto <> "" Then sSql = sSql & " and t.Clase = '$ClaseDocto$'"
        ' In period mode each bound is added only when its own field is non-empty, so either end
        ' can stay open.
        If EtiPeriodo Then
            If Periodo <> "" Then sSql = sSql & " and d.periodolibro >= '$PeriodoIni$' "
            If Periodof <> "" Then sSql = sSql & " and d.periodolibro <= '$PeriodoFin$' "
        End If
        ' The product range needs both ends. The product-type filter is applied whenever
        ' EtiProducto is set, whether or not a range was given, and its value is inlined through
        ' TextoSql.
        If EtiProducto And (ProdIni <> "" And ProdFin <> "") Then
            sSql = sSql & " And dd.Producto >= '$ProdIni$' and dd.Producto <= '$ProdFin$' "
            If TipoProd <> "" Then
                sSql = sSql & " And Pr.Tipoproducto = '" & TextoSql(TipoProd) & "' "
            End If
        ElseIf TipoProd <> "" And EtiProducto = True Then
            sSql = sSql & " And Pr.Tipoproducto = '" & TextoSql(TipoProd) & "' "
        End If

        ' Because AND binds tighter than OR, a document with a null or empty vendor passes
        ' regardless of the range; the zone filter below follows the same rule.
        If EtiVendedor And (VendIni <> "" And VendFin <> "") Then
            sSql = sSql & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' and d.Vendedor <= '$VendFin$' ) "
        End If
        If ETizona And (ZonaIni <> "" And ZonaFin <> "") Then
            sSql = sSql & "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$' and d.Zona <= '$ZonaFin$' ) "
        End If

        ' Each client bound is added independently, so a single bound gives an open-ended range.
        If EtiCliente Then
            If (CliIni <> "") Then sSql = sSql & " and d.Idctacte >= '$CLIINI$'"
            If (CliFin <> "") Then sSql = sSql & " and d.Idctacte <= '$CLIFIN$'"
        End If

        ' Text values go through TextoSql before substitution, so embedded quotes cannot end the
        ' SQL literal.
        sSql = Replace(sSql, "$Empresa$", TextoSql(MyAudit.empresa))

        sSql = Replace(sSql, "$ProdIni$", TextoSql(ProdIni))
        sSql = Replace(sSql, "$ProdFin$", TextoSql(ProdFin))
        sSql = Replace(sSql, "$FechaFin$", Format(FechaFin, "dd/MM/yyyy"))
        sSql = Replace(sSql, "$FechaIni$", Format(FechaIni, "dd/MM/yyyy"))
        sSql = Replace(sSql, "$VendIni$", TextoSql(VendIni))
        sSql = Replace(sSql, "$VendFin$", TextoSql(VendFin))
        sSql = Replace(sSql, "$ZonaIni$", TextoSql(ZonaIni))
        sSql = Replace(sSql, "$ZonaFin$", TextoSql(ZonaFin))
        sSql = Replace(sSql, "$CLIINI$", TextoSql(CliIni))
        sSql = Replace(sSql, "$CLIFIN$", TextoSql(CliFin))
        sSql = Replace(sSql, "$FiltroA$", DecodeFiltroA(False))
        ' The schema name prefixing COSTOPRODKIT is inserted as is.
        sSql = Replace(sSql, "$USRRALTAREN$", UsrRaltaren)

        ' Grouping includes line-level columns such as dd.correlativo, dd.cantidad and dd.precio,
        ' so each group is close to one document line rather than one client. HAVING then drops
        ' groups whose signed adjusted sales sum to zero.
        sSql = sSql & " group by "
        If AnalIni <> "" Then
            sSql = sSql & "$AnalIni$,"
        End If
        sSql = sSql & "dd.producto, pr.glosa,d.idctacte, d.vendedor,c.razonsocial, d.Empresa, " & _
            "TipoProducto, Pr.Familia, Pr.SubFamilia, Pr.Tipo, Pr.SubTipo, Pr.Procedencia, " & _
            "d.Bodega, d.Bodega2, d.analisis ,d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, d.AnalisisE4," & _
            "dd.analisis1,dd.analisis2,dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7," & _
            "dd.analisis8, dd.analisis9,dd.analisis10 , dd.precio, pr.unidadalt, pr.FactorAlt , pr.unidad ," & _
            "t.factorinventario,t.clase,dd.tipodocto,t.factormonto,dd.cantidad,t.sistema, " & _
            "dd.correlativo, dd.empresa , pr.kitvirtual, t.ImptoIncluido,dd.TotalIngreso,dd.total,dd.ImpuestoIngreso " & _
            "Having sum(dd.cantidad * dd.precioajustado * t.factormonto) <> 0 " & _
            "order by d.idctacte "

        ' The client column token is replaced only after the GROUP BY is appended.
        sSql = Replace(sSql, "$idctacte$", "d.idctacte")

        ' Replacing AnalIni last covers both its occurrences, in the select list and in the GROUP
        ' BY.
        sSql = Replace(sSql, "$AnalIni$", AnalIni)

        Select_Reportemargen = sSql
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a SQL string literal: ab'c becomes ab''c.
    ''' Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function TextoSql(ByVal sValor As String) As String
        If sValor Is Nothing Then Return ""
        Return sValor.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Fills an empty client or supplier range with the lowest and highest ctacte of that type for
    ''' the current company. This happens only when the matching Eti flag is set, both bounds are
    ''' empty, and TipoCtaCte names the same type. Both queries run on the shared oConexion through
    ''' one reused command, and each reader is closed in its Finally block.
    ''' </summary>
    Public Function BuscarCliPro()
        Dim oComando As New SqlClient.SqlCommand
        Dim oReader As SqlClient.SqlDataReader
        Dim sSql As String
        Dim Primera As Boolean

        Primera = True
        If EtiCliente Then
            ' The query lists max before min, so column 1 (the minimum) goes to CliIni and column
            ' 0 (the maximum) to CliFin. When the company has no clients, the aggregates are null,
            ' the IsDBNull check fails, and the range stays empty.
            If CliIni = "" And CliFin = "" And EtiCliente And TipoCtaCte = "Cliente" Then
                sSql = "Select max(ctacte) maximo , min(ctacte) minimo from Ctacte Where Empresa = '$Empresa$' and Tipoctacte = 'Cliente'"
                sSql = Replace(sSql, "$Empresa$", TextoSql(MyAudit.empresa))
                oComando.CommandText = sSql
                oComando.Connection = oConexion
                ' A CommandTimeout of 0 makes ADO.NET wait without limit for the query.
                oComando.CommandTimeout = 0
                oReader = oComando.ExecuteReader
                Try
                    If oReader.Read AndAlso Not oReader.IsDBNull(0) Then
                        CliIni = oReader.GetString(1)
                        CliFin = oReader.GetString(0)
                    End If
                Finally
                    oReader.Close()
                End Try
            ElseIf CliIni = "" And CliFin = "" Then
                CliIni = ""
                CliFin = ""
            End If
        End If
        If EtiProveedor Then
            ' The supplier query reads its columns by name, so their order in the SELECT does not
            ' matter here.
            If ProvIni = "" And ProvFin = "" And EtiProveedor And TipoCtaCte = "Proveedor" Then
                sSql = "Select min(ctacte) minimo, max(ctacte) maximo from Ctacte Where Empresa = '$Empresa$' and Tipoctacte = 'Proveedor'"
                sSql = Replace(sSql, "$Empresa$", TextoSql(MyAudit.empresa))
                oComando.CommandText = sSql
                oComando.Connection = oConexion
                oComando.CommandTimeout = 0
                oReader = oComando.ExecuteReader
                Try
                    If oReader.Read AndAlso Not oReader.IsDBNull(0) Then
                        ProvIni = CType(oReader.Item("minimo"), String)
                        ProvFin = CType(oReader.Item("maximo"), String)
                    End If
                Finally
                    oReader.Close()
                End Try
            ElseIf ProvIni = "" And ProvFin = "" Then
                ProvIni = ""
                ProvFin = ""
            End If
        End If
    End Function


End Class
