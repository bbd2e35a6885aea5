' Computes company stock from inventory opening documents and later movements, storing per-product
' totals in a global temporary table for each user. It also builds SQL filter fragments for
' product columns. BuscaApertura returns two values through ByRef arguments: the opening date, and
' the end of the window in which opening documents count. CreaTablaTemporalStock and
' CreaTablaTemporalStockP take two arguments of the same name and meaning. Every query runs on the
' shared oConexion, scoped to MyAudit.empresa. DecodeFiltroA reads the class's concept, condition
' and value fields through ColumnaProducto and ArmaWhere.
Imports System.Data.SqlClient

Partial Public Class DBTable

    ''' <summary>
    ''' The type code that Sql2Vb takes for a date (BuscaApertura reads the opening date with it).
    ''' </summary>
    Public Enum enumFormatoFecha
        VB_FECHA = VariantType.Date
    End Enum

    'vars PARA API DE DETALLE DE MOVIMIENTOS

    '------------------------------------

    Public Function BuscaApertura(ByRef perIni As String, ByRef Perfin As String, ByRef PerIniApertura As String, ByRef PerIniA As String)
        ' Measures everything against the class's FechaIni. The first query sets PerIniApertura to
        ' the latest opening date. The second and the closing comparisons set PerIniA, the last
        ' day on which opening documents are counted.
        Dim oCommand As New SqlCommand
        Dim sql As String
        Dim PerIniAux As String = ""
        Dim PerFinAux As String = ""
        Dim FechaIniApertura As Date
        Dim Aperturas As String

        If PerIniAux = "" Then PerIniAux = perIni
        If PerFinAux = "" Then PerFinAux = Perfin

        FechaIniApertura = FechaIni

        'Busca si hay Apertura
        Try
            ' Takes the latest date, on or before FechaIni, of a document whose type has class
            ' 'Apertura (i)'. Grouping by fecha collapses several documents on the same day into
            ' one row.
            Aperturas = "select top 1 fecha from documento " & _
                " where fecha <= @PERINI " & _
                " and empresa = @EMPRESA " & _
                " and tipoDocto in (select tipoDocto from tipoDocumento " & _
                                    " where empresa = @EMPRESA " & _
                                    " and clase ='Apertura (i)') " & _
                " group by fecha order by fecha desc"
            oCommand.Parameters.Clear()
            oCommand.Parameters.AddWithValue("@PERINI", CStr(FechaIniApertura))
            oCommand.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa)
            oCommand.CommandText = Aperturas
            oCommand.Connection = oConexion
            oCommand.CommandTimeout = 0
            Dim oReader As SqlDataReader = oCommand.ExecuteReader

            If oReader.Read Then
                PerIniApertura = Sql2Vb(oReader("Fecha"), enumFormatoFecha.VB_FECHA)
            Else
                ' With no opening document, PerIniApertura gets this fixed early date, so the
                ' comparisons at the end see it as earlier than FechaIni.
                PerIniApertura = "01-01-1900"
            End If
            oReader.Close()
            oCommand.Dispose()
        Catch ex As Exception
            ' A failed lookup leaves PerIniApertura holding whatever the caller passed in.
            oCommand.Dispose()
        End Try

        'Busca un cierre de Inventario, antes busca Cierre de Ejercicio
        Try
            ' Unlike the opening lookup, this query takes only closings strictly before FechaIni,
            ' using class 'cierre (i)'.
            sql = "select top 1 fecha " &
                    " from documento " &
                    " where fecha < @FECHAINI " &
                    " and empresa = @EMPRESA " &
                    " and tipoDocto in " &
                    " (select tipoDocto " &
                    " from tipoDocumento " &
                    " where empresa = @EMPRESA " &
                    " and clase ='cierre (i)') " &
                    " group by fecha " &
                    " order by fecha desc"
            oCommand.Parameters.Clear()
            oCommand.Parameters.AddWithValue("@FECHAINI", CStr(FechaIniApertura))
            oCommand.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa)
            oCommand.CommandText = sql
            oCommand.Connection = oConexion
            oCommand.CommandTimeout = 0
            Dim oReader As SqlDataReader = oCommand.ExecuteReader

            If oReader.Read Then
                ' Suppose the closing is on day 5. If FechaIni is day 8, day 6 is before it, so
                ' PerIniA becomes day 8. If FechaIni is day 6, day 6 is not before it, so PerIniA
                ' keeps day 5.
                If DateAdd(DateInterval.Day, 1, oReader("FECHA")) < FechaIniApertura Then
                    PerIniA = FechaIniApertura
                Else
                    PerIniA = oReader("Fecha")
                End If
            Else
                PerIniA = FechaIniApertura
            End If
            oReader.Close()
            oCommand.Dispose()
        Catch ex As Exception
            oCommand.Dispose()
        End Try

        ' VB converts the string PerIniApertura for comparison with the date. When the first
        ' lookup succeeded, its filter gives a date on or before FechaIni, so one branch here runs
        ' and replaces the closing-based value. For example, an opening on day 1 with FechaIni on
        ' day 10 gives PerIniA day 9. Opening documents then count for days 1 to 9, and movements
        ' from day 10.
        If PerIniApertura = FechaIniApertura Then
            PerIniA = FechaIniApertura
        ElseIf PerIniApertura < FechaIniApertura Then
            PerIniA = DateAdd(DateInterval.Day, -1, FechaIniApertura)
        End If
    End Function

    ''' <summary>
    ''' Builds a fragment starting with " and " that is appended to a query aliasing PRODUCTO as pr.
    ''' It reads the class fields ConceptoA/B, CondicionA/B, ValorA/B, Logico and TipoProd. Ubica
    ''' selects which concepts are used: only "Ubicacion" when True, every other concept when False.
    ''' </summary>
    Public Function DecodeFiltroA(Optional ByVal Ubica As Boolean = False) As String
        Dim Where As String

        Where = ""
        ' If both concepts are "(Ninguno)", or both are empty, the function assigns nothing and
        ' returns Nothing rather than an empty string.
        If Not ConceptoA = "(Ninguno)" Or Not ConceptoB = "(Ninguno)" Then
            If Not ConceptoA = "" Or Not ConceptoB = "" Then
                If Not Ubica Then

                    ' The product-type filter is applied only in the non-Ubica mode.
                    If Len(TipoProd) > 0 Then Where = " And pr.Tipoproducto = '" & Vb2Sql(TipoProd, 8) & "'"
                    If Not ConceptoA = "(Ninguno)" And Not ConceptoA = "Ubicacion" Then
                        ' This opens a parenthesis and leaves it open. The ConceptoB step, or the
                        ' Else branch below, must close it.
                        Where = Where + " and ( " & ArmaWhere(ColumnaProducto(ConceptoA), CondicionA, ValorA) & " and " & ColumnaProducto(ConceptoA) & "<>''"
                    End If

                    If Not ConceptoB = "(Ninguno)" And Not ConceptoB = "Ubicacion" Then
                        ' Suppose A is Marca equal to X, B is Color equal to R, and Logico is
                        ' True. The result is " and ( pr.[Marca] = 'X' and pr.[Marca]<>''  AND
                        ' pr.[Color] = 'R' ) and pr.[Color]<>''". If A was skipped, B opens its
                        ' own " and ( ".
                        Where = Where & " " & IIf(Not ConceptoA = "(Ninguno)" And Not ConceptoA = "Ubicacion", IIf(Logico, " AND ", " OR "), " and ( ") & " " & ArmaWhere(ColumnaProducto(ConceptoB), CondicionB, ValorB) + " )" & " and " & ColumnaProducto(ConceptoB) & "<>''"
                    Else
                        ' Reached when B is "(Ninguno)" or "Ubicacion". It closes the group only
                        ' if A opened one.
                        Where = IIf(Not ConceptoA = "(Ninguno)" And Not ConceptoA = "Ubicacion", Where & " )", Where & "")
                    End If
                Else
                    If Not ConceptoA = "(Ninguno)" And ConceptoA = "Ubicacion" Then
                        Where = Where + " and ( " & ArmaWhere(ColumnaProducto(ConceptoA), CondicionA, ValorA) & " and " & ColumnaProducto(ConceptoA) & "<>''"
                    End If

                    If Not ConceptoB = "(Ninguno)" And ConceptoB = "Ubicacion" Then
                        Where = Where & " " & IIf(Where <> "", IIf(Logico, " AND ", " or "), " and ( ") & " " & ArmaWhere(ColumnaProducto(ConceptoB), CondicionB, ValorB) + " )" + " and " & ColumnaProducto(ConceptoB) & "<>''"
                    Else
                        ' Concatenation binds tighter than "=", so "pr." & ConceptoA never equals
                        ' "(Ninguno)". The result is therefore " )" added whenever Where is
                        ' non-empty, and "" otherwise.
                        Where = IIf(Not "pr." & ConceptoA = "(Ninguno)" And Where <> "", Where & " )", "")
                    End If

                End If
                DecodeFiltroA = Where
            End If
        End If
    End Function

    Private Function ColumnaProducto(ByVal Concepto As String) As String
        ' The name is bracketed and each "]" is doubled so it cannot end the identifier. For
        ' example, Color]X becomes pr.[Color]]X].
        Return "pr.[" & Replace(Concepto, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Produces "column operator 'value'" from a condition label. Callers pass the output of
    ''' ColumnaProducto, which is never empty, so the early-exit case does not arise from them.
    ''' </summary>
    Private Function ArmaWhere(ByVal Concepto As String, ByVal Condicion As String, ByVal Valor As String) As String
        Dim Where As String
        Where = ""
        If Concepto = "" Or Concepto = "(Ninguno)" Then
        Else
            Where = Concepto
            ' Labels must match exactly; note that "Menor" carries no "que". A label outside this
            ' list appends no operator.
            Select Case Condicion
                Case "Igual que"
                    Where = Where + " = "
                Case "No igual que"
                    Where = Where + " <> "
                Case "Mayor que"
                    Where = Where + " > "
                Case "Mayor o Igual que"
                    Where = Where + " >= "
                Case "Menor"
                    Where = Where + " < "
                Case "Menor o Igual que"
                    Where = Where + " <= "
                Case "Que contenga a"
                    Where = Where + " like "
            End Select
            ' Single quotes in the value are doubled in both branches. For example, "Que contenga
            ' a" with O'Neil yields like '%O''Neil%'.
            If Condicion = "Que contenga a" Then
                Where = Where & "'%" & Replace(Valor, "'", "''") & "%'"
            Else
                Where = Where & "'" & Replace(Valor, "'", "''") & "'"
            End If
            ArmaWhere = Where
        End If
    End Function

    ''' <summary>
    ''' Reads the costeobodega setting from gen_tabcod for the company. The result is True only when
    ''' the text is "S". A missing row, any other text, or an error leaves the function's default of
    ''' False.
    ''' </summary>
    Public Function BuscarTipoCosteo() As Boolean
        Dim oComando As New SqlCommand
        Dim sql As String

        Try
            sql = " select isnull(texto, '') 'Texto' from gen_tabcod where empresa = @EMPRESA " & _
                        " and tipo = 'config.comercial' and codigo = 'costeobodega' "
            oComando.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa)

            oComando.CommandText = sql
            oComando.Connection = oConexion
            oComando.CommandTimeout = 0
            Dim oReader As SqlDataReader = oComando.ExecuteReader()
            If oReader.Read Then
                BuscarTipoCosteo = IIf(oReader("texto") = "S", True, False)
            End If
            oReader.Close()
            oComando.Dispose()
        Catch ex As Exception
            oComando.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds ##Stock plus the user name. It sums Cantidad*FactorInventario per company and
    ''' product over two sources: opening documents dated PerIniApertura to PerIniA, and other
    ''' movements from FechaIni to FechaFin.
    ''' </summary>
    Public Function CreaTablaTemporalStock(ByVal PerIniApertura As String, ByVal PerIniA As String)
        Dim oComando As New SqlCommand
        Dim sql As String

        Try
            ' The drop comes first so the SELECT INTO below can create the table again. An error,
            ' such as the table not existing yet, is ignored.
            sql = " Drop table ##Stock" & MyAudit.Usuario
            sql = Replace(sql, "$USER$", UCase(MyAudit.Usuario))
            oComando.CommandText = sql
            oComando.Connection = oConexion
            oComando.CommandTimeout = 0
            oComando.ExecuteNonQuery()
            oComando.Dispose()
        Catch ex As Exception
            oComando.Dispose()
        End Try


        Try
            ' SELECT INTO creates the table from the UNION ALL. The outer GROUP BY merges each
            ' product's opening row with its movement row.
            sql = " select empresa,producto,sum(Stock) stock " & _
                        " Into ##Stock$USER$ " & _
                        " from ( "

            ' Only documents of class 'apertura (i)' dated inside the opening window are counted.
            ' Products must be costeable, non-virtual kits of type EXISTENCIA, and lines with
            ' Vigente 'A' or 'P' are skipped.
            sql = sql & " Select  Dd.Empresa as 'Empresa' , " & _
                        " dd.producto as producto ,  " & _
                        " Sum(dd.Cantidad*dd.FactorInventario)  as Stock " & _
                        " FROM PRODUCTO Pr, " & _
                        " Documento D, " & _
                        " DocumentoD Dd , " & _
                        " TipoDocumento T  " & _
                        " Where D.Empresa = @EMPRESA " & _
                        " And d.empresa = t.empresa" & _
                        " And d.tipodocto = t.tipodocto " & _
                        " AND Dd.Empresa = D.Empresa" & _
                        " and Dd.TipoDocto = D.TipoDocto" & _
                        " and Dd.Correlativo = D.Correlativo  " & _
                        " And (Dd.FactorInventario <> 0  or dd.factorinvproyectado <> 0 ) " & _
                        " And Dd.Vigente not in ('A', 'P')  " & _
                        " and Dd.Empresa = Pr.Empresa" & _
                        " and Dd.Producto = Pr.Producto " & _
                        " and pr.kitvirtual = 'N'" & _
                        " AND pr.costeable = 'S'  " & _
                        " and d.tipodocto in (select tipoDocto from tipoDocumento where empresa = @EMPRESA and clase in ('apertura (i)') )   " & _
                        " And Pr.Tipoproducto = 'EXISTENCIA'  " & _
                        " AND  D.fecha  >= @PerIniApertura  " & _
                        " AND  d.fecha  <= @PerFinApertura  " & _
                        " group by  Dd.Empresa , " & _
                        " Dd.Producto"

            sql = sql & " union all "

            ' Types of class Apertura or Cierre are excluded here, so opening stock is counted
            ' only through the first arm. A document with Vigencia 'N' contributes only lines with
            ' a nonzero FactorInventario.
            sql = sql & " Select @EMPRESA as Empresa, " & _
                        " dd.producto as producto , " & _
                        " Sum(dd.Cantidad*dd.FactorInventario)  as 'Stock' " & _
                        " FROM DocumentoD Dd  , " & _
                        " Documento D  , " & _
                        " TipoDocumento T, " & _
                        " PRODUCTO Pr    " & _
                        " Where t.empresa = @EMPRESA  " & _
                        " and  t.clase not in ('Apertura (i)', 'Cierre (i)')  " & _
                        " and d.empresa = t.empresa " & _
                        " and d.tipodocto = t.tipodocto  " & _
                        " and dd.empresa = d.empresa" & _
                        " and dd.tipodocto = d.tipodocto" & _
                        " and dd.correlativo = d.correlativo " & _
                        " and ( dd.factorinventario <> 0 or dd.factorinvproyectado <> 0)" & _
                        " and ( d.Vigencia <> 'N' or dd.Factorinventario <> 0) " & _
                        " And Dd.Vigente not in ('A', 'P') " & _
                        " and pr.empresa = dd.empresa" & _
                        " and pr.producto = dd.producto" & _
                        " and pr.kitvirtual = 'N'" & _
                        " and pr.costeable = 'S'  " & _
                        " And Pr.Tipoproducto = 'EXISTENCIA' " & _
                        " and D.fecha >= @FECHAINI " & _
                        " and d.fecha <= @FECHAFIN " & _
                        " group by  " & _
                        " Dd.Empresa ,  Dd.Producto "

            ' For example, an opening of 10, then movements of −3 and +5 in the period, leave one
            ' row with stock 12.
            sql = sql & " ) Stock group by  empresa,producto "
            oComando.Parameters.Clear()
            oComando.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa)
            oComando.Parameters.AddWithValue("@FECHAINI", Me.FechaIni.Date)
            oComando.Parameters.AddWithValue("@FECHAFIN", Me.FechaFin.Date)
            ' The placeholder is replaced with the upper-cased user name before the command text
            ' is set.
            sql = Replace(sql, "$USER$", UCase(MyAudit.Usuario))
            oComando.Parameters.AddWithValue("@PerIniApertura", PerIniApertura)
            oComando.Parameters.AddWithValue("@PerFinApertura", PerIniA)
            oComando.CommandText = sql
            oComando.Connection = oConexion
            oComando.CommandTimeout = 0
            ' The statement returns no rows. The reader only executes the SELECT INTO and is
            ' closed at once.
            Dim oReader As SqlDataReader = oComando.ExecuteReader()
            oReader.Close()
            oComando.Dispose()
        Catch ex As Exception
            ' On failure the user sees a message, and the table may be missing for later steps.
            MsgBox("Error al crear tabla temporal de Stock")
        End Try
    End Function

    ''' <summary>
    ''' Same two-source build as CreaTablaTemporalStock, into ##StockP plus the user name, but the
    ''' quantity also includes the part of each line still unassigned.
    ''' </summary>
    Public Function CreaTablaTemporalStockP(ByVal PerIniApertura As String, ByVal PerIniA As String)
        Dim oComando As New SqlCommand
        Dim sql As String

        Try
            sql = " Drop table ##StockP" & MyAudit.Usuario
            sql = Replace(sql, "$USER$", UCase(MyAudit.Usuario))
            oComando.CommandText = sql
            oComando.Connection = oConexion
            oComando.CommandTimeout = 0
            oComando.ExecuteNonQuery()
            oComando.Dispose()
        Catch ex As Exception
            oComando.Dispose()
        End Try


        Try
            sql = " select empresa,producto,sum(Stock) stock " & _
                        " Into ##StockP$USER$ " & _
                        " from ( "

            ' Each line adds Cantidad*FactorInventario plus
            ' (Cantidad-CantidadAsignada)*FactorInvProyectado. For example, Cantidad 10,
            ' CantidadAsignada 4, FactorInventario 0 and FactorInvProyectado 1 give 6.
            sql = sql & " Select  Dd.Empresa as 'Empresa' , " & _
                        " dd.producto as producto ,  " & _
                        " Sum((dd.Cantidad*dd.FactorInventario+(dd.Cantidad-dd.CantidadAsignada)*dd.FactorInvProyectado))  as Stock " & _
                        " FROM PRODUCTO Pr, " & _
                        " Documento D, " & _
                        " DocumentoD Dd , " & _
                        " TipoDocumento T  " & _
                        " Where D.Empresa = @EMPRESA " & _
                        " And d.empresa = t.empresa" & _
                        " And d.tipodocto = t.tipodocto " & _
                        " AND Dd.Empresa = D.Empresa" & _
                        " and Dd.TipoDocto = D.TipoDocto" & _
                        " and Dd.Correlativo = D.Correlativo  " & _
                        " And (Dd.FactorInventario <> 0  or dd.factorinvproyectado <> 0 ) " & _
                        " And Dd.Vigente not in ('A', 'P')  " & _
                        " and Dd.Empresa = Pr.Empresa" & _
                        " and Dd.Producto = Pr.Producto " & _
                        " and pr.kitvirtual = 'N'" & _
                        " AND pr.costeable = 'S'  " & _
                        " and d.tipodocto in (select tipoDocto from tipoDocumento where empresa = @EMPRESA and clase in ('apertura (i)') )   " & _
                        " And Pr.Tipoproducto = 'EXISTENCIA'  " & _
                        " AND  D.fecha  >= @PerIniApertura  " & _
                        " AND  d.fecha  <= @PerFinApertura  " & _
                        " group by  Dd.Empresa , " & _
                        " Dd.Producto"

            sql = sql & " union all "

            sql = sql & " Select @EMPRESA as Empresa, " & _
                        " dd.producto as producto , " & _
                        " Sum((dd.Cantidad*dd.FactorInventario+(dd.Cantidad-dd.CantidadAsignada)*dd.FactorInvProyectado))  " & _
                        " as 'Stock' " & _
                        " FROM DocumentoD Dd  , " & _
                        " Documento D  , " & _
                        " TipoDocumento T, " & _
                        " PRODUCTO Pr    " & _
                        " Where t.empresa = @EMPRESA  " & _
                        " and  t.clase not in ('Apertura (i)', 'Cierre (i)')  " & _
                        " and d.empresa = t.empresa " & _
                        " and d.tipodocto = t.tipodocto  " & _
                        " and dd.empresa = d.empresa" & _
                        " and dd.tipodocto = d.tipodocto" & _
                        " and dd.correlativo = d.correlativo " & _
                        " and ( dd.factorinventario <> 0 or dd.factorinvproyectado <> 0)" & _
                        " and ( d.Vigencia <> 'N' or dd.Factorinventario <> 0) " & _
                        " And Dd.Vigente not in ('A', 'P') " & _
                        " and pr.empresa = dd.empresa" & _
                        " and pr.producto = dd.producto" & _
                        " and pr.kitvirtual = 'N'" & _
                        " and pr.costeable = 'S'  " & _
                        " And Pr.Tipoproducto = 'EXISTENCIA' " & _
                        " and D.Fecha >= @FECHAINI " & _
                        " and d.Fecha <= @FECHAFIN " & _
                        " group by  " & _
                        " Dd.Empresa ,  Dd.Producto "

            ' The outer GROUP BY merges the opening and movement rows per product, as in the plain
            ' stock table.
            sql = sql & " ) StockP group by  empresa,producto "
            oComando.Parameters.Clear()
            oComando.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa)
            oComando.Parameters.AddWithValue("@FECHAINI", Me.FechaIni.Date)
            oComando.Parameters.AddWithValue("@FECHAFIN", Me.FechaFin.Date)
            sql = Replace(sql, "$USER$", UCase(MyAudit.Usuario))
            oComando.Parameters.AddWithValue("@PerIniApertura", PerIniApertura)
            oComando.Parameters.AddWithValue("@PerFinApertura", PerIniA)
            oComando.CommandText = sql
            oComando.Connection = oConexion
            oComando.CommandTimeout = 0
            Dim oReader As SqlDataReader = oComando.ExecuteReader()
            oReader.Close()
            oComando.Dispose()
        Catch ex As Exception
            ' A failure here leaves ##StockP possibly missing, with only this message shown.
            MsgBox("Error al crear tabla temporal de Stock Proyectado")
        End Try
    End Function


End Class
