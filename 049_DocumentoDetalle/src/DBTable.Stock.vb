Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient

''' <summary>
''' The members of DBTable that only Stock Producto uses: its columns, the warehouse range and stock
''' options, and the stock report. The rest of DBTable is 007's, linked.
''' </summary>
Partial Public Class DBTable

    ''' <summary>
    ''' Warehouse range applied to dd.Bodega. An empty value leaves that end open.
    ''' </summary>
    Public BodIni As String
    Public BodFin As String
    ''' <summary>
    ''' True orders the result by product code, false by description (Glosa). Warehouse is the
    ''' second key in both cases.
    ''' </summary>
    Public OrdenProducto As Boolean
    ''' <summary>
    ''' ProdStock and ProdSinStock filter on the computed stock. They are ignored whenever
    ''' ProdSinMovto is set.
    ''' </summary>
    Public ProdStock As Boolean
    Public ProdSinStock As Boolean
    ''' <summary>
    ''' Has an effect only when the report name asks for a movement column.
    ''' </summary>
    Public ProdSinMovto As Boolean
    ''' <summary>
    ''' Limits the result to products whose Vigente is 'S'.
    ''' </summary>
    Public SoloProdVigente As Boolean

    ''' <summary>
    ''' A report that takes no period takes dates, as CR_UnBoundReport labels them.
    ''' </summary>
    Public ReadOnly Property EtiFecha As Boolean
        Get
            ' Always the opposite of EtiPeriodo.
            EtiFecha = Not EtiPeriodo
        End Get
    End Property

    ''' <summary>
    ''' The values are the constants that FrmMain hands Control2Table (2 to 6, 9 and 10); fhc_Vigencia
    ''' is read by nothing of 049's, but 007's linked DBTable.vb (ListValue) names it.
    ''' </summary>
    Public Enum fhc_Columns

        fhc_Periodo = 2
        fhc_Periodof = 3
        fhc_TipoProd = 4
        fhc_ProdIni = 5
        fhc_ProdFin = 6
        fhc_BodIni = 9
        fhc_BodFin = 10
        fhc_CondicionA = 11
        fhc_CondicionB = 12
        fhc_ConceptoA = 13
        fhc_ConceptoB = 14
        fhc_ValorA = 15
        fhc_ValorB = 16
        fhc_Vigencia = 17

    End Enum

    ''' <summary>
    ''' fhc_Vigencia has no case. Reading it returns Nothing, and assigning it stores nothing.
    ''' </summary>
    Default Public Property Item(ByVal Column As fhc_Columns) As String
        Get
            Select Case Column
                Case fhc_Columns.fhc_Periodo : Item = Periodo
                Case fhc_Columns.fhc_Periodof : Item = Periodof
                Case fhc_Columns.fhc_TipoProd : Item = TipoProd
                Case fhc_Columns.fhc_ProdIni : Item = ProdIni
                Case fhc_Columns.fhc_ProdFin : Item = ProdFin
                Case fhc_Columns.fhc_BodIni : Item = BodIni
                Case fhc_Columns.fhc_BodFin : Item = BodFin
                Case fhc_Columns.fhc_CondicionA : Item = CondicionA
                Case fhc_Columns.fhc_CondicionB : Item = CondicionB
                Case fhc_Columns.fhc_ConceptoA : Item = ConceptoA
                Case fhc_Columns.fhc_ConceptoB : Item = ConceptoB
                Case fhc_Columns.fhc_ValorA : Item = ValorA
                Case fhc_Columns.fhc_ValorB : Item = ValorB
            End Select
        End Get

        Set(ByVal Value As String)
            ' Every value is trimmed and cut to 40 characters before it is stored. For example, "
            ' B01  " is stored as "B01".
            Value = Left(Trim(Value), 40)
            Select Case Column
                Case fhc_Columns.fhc_Periodo : Periodo = Value
                Case fhc_Columns.fhc_Periodof : Periodof = Value
                Case fhc_Columns.fhc_TipoProd : TipoProd = Value
                Case fhc_Columns.fhc_ProdIni : ProdIni = Value
                Case fhc_Columns.fhc_ProdFin : ProdFin = Value
                Case fhc_Columns.fhc_BodIni : BodIni = Value
                Case fhc_Columns.fhc_BodFin : BodFin = Value
                Case fhc_Columns.fhc_CondicionA : CondicionA = Value
                Case fhc_Columns.fhc_CondicionB : CondicionB = Value
                Case fhc_Columns.fhc_ConceptoA : ConceptoA = Value
                Case fhc_Columns.fhc_ConceptoB : ConceptoB = Value
                Case fhc_Columns.fhc_ValorA : ValorA = Value
                Case fhc_Columns.fhc_ValorB : ValorB = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Stock of each product and warehouse from the inventory lines of documentod, up to the final
    ''' date (or period). The report's name picks the extra columns and conditions: minimum and
    ''' maximum stock, movement (of sales or purchases) between the dates, lot and serial.
    ''' </summary>
    Public Function ArmaSelectStock(ByVal cm As SqlCommand) As String
        ' Builds the query as a template with $NAME$ markers and fills them in at the end. Its
        ' parameters are added to cm, so the same command must then run the returned text.
        Dim sql As String
        Dim myWhere As String = ""
        Dim mySelect As String = ""
        Dim myFrom As String = ""
        Dim myGroup As String = ""
        Dim myHaving As String = ""
        Dim myMovto As String = ""
        ' Stock is the sum of quantity times the inventory factor. Lines with factor 0 are
        ' excluded, as are lines with Vigente 'A' or 'P'.
        Dim myStock As String = "SUM(dd.Cantidad * dd.FactorInventario)"

        sql = " SELECT pr.Producto, pr.Glosa, pr.TipoProducto, pr.Unidad, dd.Bodega $PSELECT$, " & _
              " $STOCK$ AS Stock " & _
              " FROM producto pr, documento d, tipodocumento t, documentod dd $PFROM$ " & _
              " WHERE pr.Empresa = @EMPRESA " & _
              " AND dd.Empresa = pr.Empresa AND dd.Producto = pr.Producto " & _
              " AND d.Empresa = dd.Empresa AND d.TipoDocto = dd.TipoDocto AND d.Correlativo = dd.Correlativo " & _
              " AND t.Empresa = d.Empresa AND t.TipoDocto = d.TipoDocto " & _
              " AND dd.FactorInventario <> 0 AND dd.Vigente NOT IN ('A', 'P') " & _
              " $PWHERE$ $FiltroA$ " & _
              " GROUP BY pr.Producto, pr.Glosa, pr.TipoProducto, pr.Unidad, dd.Bodega $PGROUP$ " & _
              " $PHAVING$ " & _
              " ORDER BY $PORDER$ "

        ' Parameters are cleared so that a repeated call on the same command does not add
        ' duplicate names.
        cm.Parameters.Clear()
        ' Appending "" turns a Nothing company into an empty string.
        cm.Parameters.AddWithValue("@EMPRESA", MyAudit.empresa & "")

        ' The cutoff is either the accounting period or the line date. The start date FechaIni is
        ' used only for the movement column.
        If EtiPeriodo Then
            myWhere = myWhere & " AND d.PeriodoLibro <= @PERIODOFIN "
            cm.Parameters.AddWithValue("@PERIODOFIN", Periodof & "")
        Else
            myWhere = myWhere & " AND dd.Fecha <= @FECHAFIN "
            cm.Parameters.AddWithValue("@FECHAFIN", FechaFin)
        End If
        ' The product range applies only when the report uses product labels. The type, warehouse
        ' and vigente filters apply always.
        If EtiProducto And ProdIni <> "" Then
            myWhere = myWhere & " AND pr.Producto >= @PRODINI "
            cm.Parameters.AddWithValue("@PRODINI", ProdIni)
        End If
        If EtiProducto And ProdFin <> "" Then
            myWhere = myWhere & " AND pr.Producto <= @PRODFIN "
            cm.Parameters.AddWithValue("@PRODFIN", ProdFin)
        End If
        If TipoProd <> "" Then
            myWhere = myWhere & " AND pr.TipoProducto = @TIPOPROD "
            cm.Parameters.AddWithValue("@TIPOPROD", TipoProd)
        End If
        If BodIni <> "" Then
            myWhere = myWhere & " AND dd.Bodega >= @BODINI "
            cm.Parameters.AddWithValue("@BODINI", BodIni)
        End If
        If BodFin <> "" Then
            myWhere = myWhere & " AND dd.Bodega <= @BODFIN "
            cm.Parameters.AddWithValue("@BODFIN", BodFin)
        End If
        If SoloProdVigente Then myWhere = myWhere & " AND pr.Vigente = 'S' "

        If InStr(reportName, "Stock Minimo") > 0 Then
            ' The LEFT JOIN keeps lines whose product has no prodbodegas row. Example: pb missing,
            ' pr.StockMinimo 10 and stock 4, so the minimum is 10 and the row is listed.
            myFrom = " LEFT JOIN prodbodegas pb ON pb.Empresa = dd.Empresa AND pb.Bodega = dd.Bodega AND pb.Producto = dd.Producto "
            mySelect = ", COALESCE(pb.Stockminimo, pr.StockMinimo, 0) AS StockMinimo "
            myGroup = ", pb.Stockminimo, pr.StockMinimo "
            myHaving = " AND $STOCK$ < COALESCE(pb.Stockminimo, pr.StockMinimo, 0) "
        End If
        ' Each name check overwrites mySelect, myGroup and myHaving. A name containing both "Stock
        ' Minimo" and "Stock Maximo" ends with the maximum version only.
        If InStr(reportName, "Stock Maximo") > 0 Then
            mySelect = ", pr.StockMaximo "
            myGroup = ", pr.StockMaximo "
            myHaving = " AND pr.StockMaximo > 0 AND $STOCK$ > pr.StockMaximo "
        End If
        If InStr(reportName, "LoteSerie") > 0 Then
            ' Adding lot and serial to the grouping splits each product's stock per lot and
            ' serial.
            mySelect = ", dd.Lote, dd.Serie "
            myGroup = ", dd.Lote, dd.Serie "
        End If

        ' Movement between the dates: any inventory line, or only those of sales or of purchases.
        If InStr(reportName, "Sin Movimiento") > 0 Then myMovto = " "
        If InStr(reportName, "Sin Ventas") > 0 Then myMovto = " AND t.Sistema = 'VENTAS' "
        ' The later checks win: "Sin Compras" overrides "Sin Ventas", which overrides "Sin
        ' Movimiento".
        If InStr(reportName, "Sin Compras") > 0 Then myMovto = " AND t.Sistema = 'COMPRAS' "
        If myMovto <> "" Then
            ' With " " the result is "SUM(CASE WHEN dd.Fecha >= @FECHAINI THEN dd.Cantidad ELSE 0
            ' END)". The upper bound is the cutoff already in the WHERE clause.
            myMovto = "SUM(CASE WHEN dd.Fecha >= @FECHAINI" & myMovto & "THEN dd.Cantidad ELSE 0 END)"
            cm.Parameters.AddWithValue("@FECHAINI", FechaIni)
            mySelect = mySelect & ", " & myMovto & " AS Movimiento "
            If ProdSinMovto Then myHaving = myHaving & " AND " & myMovto & " = 0 "
        End If

        ' With and without stock exclude each other; neither (or both) takes every product.
        If Not ProdSinMovto Then
            If ProdStock And Not ProdSinStock Then myHaving = myHaving & " AND $STOCK$ <> 0 "
            If ProdSinStock And Not ProdStock Then myHaving = myHaving & " AND $STOCK$ = 0 "
        End If
        ' Mid from position 6 removes the leading " AND " (five characters). For example, " AND
        ' $STOCK$ <> 0 " becomes " HAVING $STOCK$ <> 0 ".
        If myHaving <> "" Then myHaving = " HAVING " & Mid(myHaving, 6)

        ' Ubicacion filters the location of the line, the other concepts the product.
        myWhere = myWhere & Replace(DecodeFiltroA(True), "pr.[", "dd.[")

        sql = Replace(sql, "$PSELECT$", mySelect)
        sql = Replace(sql, "$PFROM$", myFrom)
        sql = Replace(sql, "$PWHERE$", myWhere)
        sql = Replace(sql, "$FiltroA$", DecodeFiltroA(False))
        sql = Replace(sql, "$PGROUP$", myGroup)
        sql = Replace(sql, "$PHAVING$", myHaving)
        ' $STOCK$ is replaced after $PHAVING$ and $PSELECT$, so the markers those fragments carry
        ' are expanded too.
        sql = Replace(sql, "$STOCK$", myStock)
        sql = Replace(sql, "$PORDER$", IIf(OrdenProducto, "pr.Producto, dd.Bodega", "pr.Glosa, dd.Bodega"))

        ArmaSelectStock = sql
    End Function

    ''' <summary>
    ''' Returns -1 when the query finds no rows, and Err.Number after an exception. Otherwise
    ''' nothing is assigned, so it returns 0.
    ''' </summary>
    Function CR_ProcessReport() As Long

        Dim cm As New SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable
        Dim reportSource As Integer

        Try

            cm.CommandText = ArmaSelectStock(cm)
            cm.Connection = oConexion
            ' A timeout of 0 lets the query run without a time limit.
            cm.CommandTimeout = 0
            dt = New DataTable("Recordset")
            da = New SqlDataAdapter(cm)
            da.Fill(dt)

            If dt.Rows.Count = 0 Then
                MsgBox("No existen datos para la consulta seleccionada.", MsgBoxStyle.Information, "Raltaren ERP - Comercial")
                CR_ProcessReport = -1
                Exit Function
            End If

            Report = New ReportDocument
            ' reportName both picks the SQL variants and names the .rpt file under
            ' reportes\<application>\.
            Report.Load((Application.StartupPath & "\reportes\" & Trim(StrAplicacionExe) & "\" & reportName & ".rpt"))
            reportSource = CR_UnBoundReport(Report, Nothing)

            ' The data table is attached only when Logon returns True.
            If Logon(Report, StrServer, StrDB, StrUsrFlex, StrPwdFlex) = True Then
                Report.SetDataSource(dt)
                Report.Refresh()
            End If

            reportSource = CR_FormatReport(Report)

        Catch ex As Exception
            CR_ProcessReport = Err.Number
            MsgBox("Error : En la generación del reporte : " & ex.Message)
        End Try

    End Function

End Class
