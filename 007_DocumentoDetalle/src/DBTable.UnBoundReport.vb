' Prepares Crystal Reports documents without a bound data source by writing company header values
' and labels for the active filters into the report's formula fields, and adjusts the decimals
' shown by numeric fields. CR_UnBoundReport runs two queries on the shared oConexion connection.
' The first reads the company's business description. The second is a single-row select whose
' column aliases match formula names, and each column is copied into the formula of the same name.
' The filter state it reads, such as IncFiltros, the Eti flags, the ranges and reportName, lives
' in other class members and must be set before the call. SqlTexto escapes the text values
' embedded in the SQL, while CR_FormatReport separately rewrites decimal places from
' SysDecimalesI.
Partial Public Class DBTable


    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a T-SQL string literal; for example
    ''' O'Brien becomes O''Brien. It does not add the surrounding quotes, which the callers write
    ''' themselves.
    ''' </summary>
    Private Function SqlTexto(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Column aliases in the SELECT built here are the report's formula names. Adding a label
    ''' therefore means adding an aliased column here and a formula with the same name in the
    ''' report.
    ''' </summary>
    Private Function CR_UnBoundReport(ByVal Report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal cnn As ADODB.Connection) As Long

        Err.Clear()
        Dim cm As New SqlClient.SqlCommand
        Err.Clear()
        Dim sql As String
        Dim i As Integer
        Dim j As Long
        Dim GiroDeLaEmpresa As String
        Dim dr As SqlClient.SqlDataReader
        Dim rs As New ADODB.Recordset

        ' The business description is read on its own and later embedded as a literal in the
        ' second query. COALESCE with RTRIM turns a null TEXTO into an empty, trimmed string.
        sql = " SELECT coalesce(rtrim(TEXTO),'') as TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='GIRO' "
        sql = Replace(sql, "$EMPRESA$", SqlTexto(MyAudit.empresa))

        cm.CommandText = sql
        cm.Connection = oConexion
        cm.CommandTimeout = 0
        dr = cm.ExecuteReader

        ' Only the first matching row is used.
        If dr.Read Then
            GiroDeLaEmpresa = Sql2Vb(dr.Item("texto"), 8)
        End If
        dr.Close()
        cm.Dispose()

        ' Keeps only the first line of a multi-line description by cutting just before the first
        ' carriage return, so Line1 CR LF Line2 becomes Line1.
        If InStr(GiroDeLaEmpresa, Convert.ToChar(13)) > 0 Then
            j = InStr(GiroDeLaEmpresa, Convert.ToChar(13)) - 1
            GiroDeLaEmpresa = Microsoft.VisualBasic.Left(GiroDeLaEmpresa, j)
        End If

        ' CfgGiro and CfgUsuario are literals rather than columns. The T0n columns come from the
        ' single-row derived tables in the FROM clause added further down.
        sql = "Select "
        sql = sql & "T01.TEXTO  as CfgEmpresa,"
        sql = sql & "'" & SqlTexto(Trim(MyAudit.Usuario)) & "' as 'CfgUsuario', "
        sql = sql & "T02.TEXTO as CfgDireccion,"
        sql = sql & "T03.TEXTO as CfgComuna,"
        sql = sql & "T04.TEXTO as CfgCiudad,"
        sql = sql & "T05.TEXTO as CfgTelefono,"
        sql = sql & "T06.TEXTO as CfgCodigoLegal,"
        sql = sql & "/*T07.TEXTO*/'" & SqlTexto(GiroDeLaEmpresa) & "' as CfgGiro,"
        sql = sql & "T08.TEXTO as CfgRutRepLegal,"
        sql = sql & "T09.TEXTO as CfgRepLegal, " 'V4.0 al 2010
        sql = sql & "'ctactenombre' as Cfggrupo1 " 'V4.0 al 2010

        ' Filter labels are added only when IncFiltros is set; otherwise only the grouping label
        ' can appear. Labels with empty values are left out, so the matching formula keeps
        ' whatever text the report already holds.
        If IncFiltros Then
            ' Dates and periods are alternatives: EtiPeriodo selects the period labels, and
            ' otherwise the start and end dates are used.
            If Not EtiPeriodo Then
                If Format(FechaIni, "dd/MM/yyyy") <> "0" Then
                    sql = sql & " , 'Fecha Inicial: " & Format(FechaIni, "dd/MM/yyyy") & " ' as cfgFechaInicio"
                End If
                If Format(FechaFin, "dd/MM/yyyy)") <> "0" Then
                    sql = sql & " ,'Fecha Final: " & Format(FechaFin, "dd/MM/yyyy") & "' as cfgFechaFinal"
                End If
            End If
            'v4.2 19-08-2010
            If EtiPeriodo Then
                If Periodo <> "" Then
                    sql = sql & " , 'Periodo: " & SqlTexto(Periodo) & " ' as cfgPeriodo"
                End If
                If Periodof <> "" Then
                    sql = sql & " ,'Periodo Final: " & SqlTexto(Periodof) & "' as cfgPeriodoFinal"
                End If
            End If
            If EtiClases And ClaseDocto <> "" Then
                sql = sql & " , 'Clase Documento: " & SqlTexto(ClaseDocto) & "' as cfgClaseDocto"
            End If
            ' The product labels, including the product type, appear only when both product bounds
            ' are filled.
            If EtiProducto And (ProdIni <> "" And ProdFin <> "") Then
                If ProdIni <> "" Then
                    sql = sql & " , 'Producto Inicial: " & SqlTexto(ProdIni) & "' as cfgProductoInicial" 'v3.2 1409
                End If
                If ProdFin <> "" Then
                    sql = sql & " , 'Producto Final: " & SqlTexto(ProdFin) & "' as cfgProductoFinal" 'v3.2 1409
                End If
                If TipoProd <> "" Then
                    sql = sql & " , 'Tipo Producto: " & SqlTexto(TipoProd) & "' as cfgTipoProducto"
                End If
            End If
            'v4.2
            If Not (EtiTInv) AndAlso EtiTipoDocto Then
                If TipoDocto <> "" Then
                    sql = sql & " , 'Tipo Documento: " & SqlTexto(TipoDocto) & "' as cfgTipoDocumento"
                End If
                If NroDoctoIni <> "" Then
                    sql = sql & " , 'Numero Documento Inicial: " & SqlTexto(NroDoctoIni) & "' as cfgNroInicial"
                End If
                If NroDoctoFin <> "" Then
                    sql = sql & " , 'Numero Documento Final: " & SqlTexto(NroDoctoFin) & "' as cfgNroFinal"
                End If
            End If
            '**-v4.0 al 2010 (17/02/2010) CtaCte
            If CliProv = "" Then
                'V4.0 al 2010
                If EtiProveedor Then
                    ' This branch runs only when CliProv is empty. Supplier and customer ranges
                    ' are then labelled separately.
                    If ProvIni <> "" Then
                        sql = sql & " , 'Proveedor Inicial: " & SqlTexto(ProvIni) & "' as cfgProveedorInicial" '1909 v3.2
                    End If
                    If ProvFin <> "" Then
                        sql = sql & " , 'Proveedor Final: " & SqlTexto(ProvFin) & "' as cfgProveedorFinal" '1909 v3.2
                    End If
                End If
                'V4.0 al 2010
                If EtiCliente And (CliIni <> "" And CliFin <> "") Then
                    ' Customer labels, like product labels, require both bounds to be filled.
                    If CliIni <> "" Then
                        sql = sql & " , 'Cliente Inicial: " & SqlTexto(CliIni) & "' as cfgClienteInicial" 'v3.2 1409
                    End If
                    If CliFin <> "" Then
                        sql = sql & " , 'Cliente Final: " & SqlTexto(CliFin) & "' as cfgClienteFinal" 'v3.2 1409
                    End If
                End If
            Else
                'V4.0 al 2010
                sql = sql & " , 'CtaCte: " & SqlTexto(CliProv) & "' as cfgCtaCte"
                'V4.0 al 2010
            End If
            'v4.2 05-09-2010
            'V4.0 al 2010
            '**+v4.0 al 2010 (14/02/2010)
            If (AnalIni <> "") Then
                ' Shows the part after the first dot, so A.B gives B. With no dot, InStr returns 0
                ' and the whole value is shown.
                sql = sql & " , 'Agrupamiento: " & SqlTexto(Mid(AnalIni, InStr(AnalIni, ".") + 1, Len(AnalIni))) & "' as cfgAgrupamiento"
            End If
            'v4.2
            If (ConceptoA <> "" And ConceptoA <> "(Ninguno)") Then
                ' Shows concept, condition and value separated by spaces; "(Ninguno)" counts as no
                ' selection.
                sql = sql & ", '" & SqlTexto(ConceptoA) & " " & SqlTexto(CondicionA) & " " & SqlTexto(ValorA) & "' as CfgAvanzadaA "
            End If
            If (ConceptoB <> "" And ConceptoB <> "(Ninguno)") Then
                ' The second condition is prefixed with Y when Logico is true and O otherwise,
                ' showing how it combines with the first.
                sql = sql & ", '" & IIf(Logico, "Y", "O") & " " & SqlTexto(ConceptoB) & " " & SqlTexto(CondicionB) & " " & SqlTexto(ValorB) & "' as CfgAvanzadaB "
            End If
            ' The remaining range filters share one pattern: the Eti flag enables the pair, and
            ' each bound is labelled only when it is non-empty.
            If EtiCentroCosto Then   '20111005
                If CcostoIni <> "" Then
                    sql = sql & " , 'Centro Costo Inicial: " & SqlTexto(CcostoIni) & "' as cfgCcostoIni"
                End If
                If CcostoFin <> "" Then
                    sql = sql & " , 'Centro Costo Final: " & SqlTexto(CcostoFin) & "' as cfgCcostoFin"
                End If
            End If
            If EtiVendedor Then   '20111005
                If VendIni <> "" Then
                    sql = sql & " , 'Vendedor Inicial: " & SqlTexto(VendIni) & "' as cfgVendIni"
                End If
                If VendFin <> "" Then
                    sql = sql & " , 'Vendedor Final: " & SqlTexto(VendFin) & "' as cfgVendFin"
                End If
            End If
            If EtiComprador Then   '20111005
                If CompraIni <> "" Then
                    sql = sql & " , 'Comprador Inicial: " & SqlTexto(CompraIni) & "' as cfgCompraIni"
                End If
                If CompraFin <> "" Then
                    sql = sql & " , 'Comprador Final: " & SqlTexto(CompraFin) & "' as cfgCompraFin"
                End If
            End If
            If EtiLocal Then   '20111005
                If LocalIni <> "" Then
                    sql = sql & " , 'Local Inicial: " & SqlTexto(LocalIni) & "' as cfgLocalIni"
                End If
                If LocalFin <> "" Then
                    sql = sql & " , 'Local Final: " & SqlTexto(LocalFin) & "' as cfgLocalFin"
                End If
            End If
            If ETizona Then   'v3.9
                If ZonaIni <> "" Then
                    sql = sql & " , 'Zona Inicial: " & SqlTexto(ZonaIni) & "' as cfgZonaIni"
                End If
                If ZonaFin <> "" Then
                    sql = sql & " , 'Zona Final: " & SqlTexto(ZonaFin) & "' as cfgZonaFin"
                End If
            End If
            If EtiFechaEntrega Then  '5194 v3.8 16/10/2008
                If FechaEntregaIni <> "" Then
                    sql = sql & " , 'Fecha Entrega Inicial: " & SqlTexto(FechaEntregaIni) & "' as cfgFechaEntregaIni"
                End If
                If FechaEntregaFin <> "" Then
                    sql = sql & " , 'Fecha Entrega Final: " & SqlTexto(FechaEntregaFin) & "' as cfgFechaEntregaFin"
                End If
            End If
            'Fin Filtros
        Else
            ' Without filters the grouping label is still shown, built the same way as above.
            If (AnalIni <> "") Then
                sql = sql & " , 'Agrupamiento: " & SqlTexto(Mid(AnalIni, InStr(AnalIni, ".") + 1, Len(AnalIni))) & "' as cfgAgrupamiento"
            End If
        End If

        'V4.2 17-08-2010
        If InStr(reportName, "Kit Virtual") > 0 Then
            ' Reports whose name contains Kit Virtual also receive the database user and the
            ' document validity.
            sql = sql & " , '" & SqlTexto(UsrRaltaren) & "' as cfgUsuarioBD"
            sql = sql & " , '" & SqlTexto(Vigencia) & "' as cfgVigenciaDoc"
        End If
        'V4.2 29-04-2010
        sql = sql & " , '" & IncFiltros & " ' as cfgFiltros "
        'V4.2 25-08-2010
        sql = sql & " , '" & IIf(BoCerrado, "S", "N") & "' as cfgCerrado "
        '**v4.2 08-06-2010
        If InStr(reportName, "Inventario") > 0 Then
            ' For inventory reports this alias carries the ColocaUbicacion flag as S or N. Other
            ' reports get the CFGColocaTipodocto text under the same alias.
            sql = sql & " , '" & IIf(ColocaUbicacion, "S", "N") & "' as CFGColocaTipodocto "
        Else
            sql = sql & " , '" & SqlTexto(CFGColocaTipodocto) & "' as CFGColocaTipodocto "
        End If
        'ChkAgrCliente Cta.Cte. 21-06-2010
        If InStr(reportName, "Consumos") > 0 Then
            sql = sql & " , '" & IIf(ChkAgrCliente, "S", "N") & "' as CfgAgrupaCtacte "
        End If
        ' Each derived table returns TEXTO for one CONFIG.EMPRESA code, and the comma list cross
        ' joins them into a single row. If any code is missing for the company, the result has no
        ' rows and no formula is set in the loop below.
        sql = sql + " FROM (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='RAZON') T01,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='DIRECCION') T02,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='COMUNA') T03,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CIUDAD') T04,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='FONO') T05,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGAL') T06,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGALREP') T08,"
        sql = sql + "(SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='REPLEGAL') T09" 'V4.0 al 2010

        ' Every $EMPRESA$ placeholder in the FROM clause is replaced at once with the escaped
        ' company code.
        sql = Replace(sql, "$EMPRESA$", SqlTexto(MyAudit.empresa))

        cm.CommandText = sql
        cm.Connection = oConexion
        cm.CommandTimeout = 0

        dr = cm.ExecuteReader

        If dr.Read Then

            ' Every column, whether header or label, goes into the formula of the same name.
            For i = 0 To dr.FieldCount - 1
                Try
                    ' The value is written as a Crystal string literal: wrapped in double quotes,
                    ' with inner double quotes doubled, so Ab"c becomes "Ab""c". An error for one
                    ' column is swallowed, so the remaining columns are still copied.
                    Report.DataDefinition.FormulaFields("" & dr.GetName(i) & "").Text = """" & Replace(dr("" & dr.GetName(i) & "") & "", """", """""") & """"  'Encerrar comillas
                Catch ex As Exception
                End Try
            Next

        End If

        'Cuando se trata de otra pagina
        Try
            'v3.7 20100106
            Report.DataDefinition.FormulaFields("CfgCantDecimCant").Text = SysDecimalesC.ToString
            ' This runs even when the query returned no row. It shares a Try with the previous
            ' assignment, so it is skipped if that one fails.
            Report.DataDefinition.FormulaFields("CfgCantDecimMoneB").Text = SysDecimalesBP.ToString
        Catch ex As Exception

        End Try

        dr.Close()
        cm.Dispose()
    End Function

    ''' <summary>
    ''' Visits every report object from section index 1 onward, so section 0 is not adjusted. Only
    ''' number and currency field objects are changed.
    ''' </summary>
    Private Function CR_FormatReport(ByVal Report As CrystalDecisions.CrystalReports.Engine.ReportDocument) As Long
        Dim I As Integer
        Dim o As Integer
        Dim oField As CrystalDecisions.CrystalReports.Engine.FieldObject
        Dim Miles As String
        Dim Decimales As String
        Dim Decimaref As Integer

        DetSeparadores(Miles, Decimales)
        ' The inventory decimal setting drives all fields that are still at 2 decimals.
        Decimaref = SysDecimalesI

        For I = 1 To Report.ReportDefinition.Sections.Count - 1
            For o = 0 To Report.ReportDefinition.Sections(I).ReportObjects.Count - 1

                If Report.ReportDefinition.Sections(I).ReportObjects(o).Kind = CrystalDecisions.Shared.ReportObjectKind.FieldObject Then

                    ' The cast relies on the Kind check above; objects of other kinds are skipped.
                    oField = Report.ReportDefinition.Sections(I).ReportObjects(o)

                    If oField.DataSource.ValueType = CrystalDecisions.Shared.FieldValueType.CurrencyField Or oField.DataSource.ValueType = CrystalDecisions.Shared.FieldValueType.NumberField Then

                        ' Only numeric fields left at exactly 2 decimals take the inventory
                        ' decimal setting. Fields with other decimal counts keep their own unless
                        ' they exceed 5. Rounding follows the decimals shown: 11 - decimals, for
                        ' example 8 for 3 decimals.
                        If oField.FieldFormat.NumericFormat.DecimalPlaces = 2 Then
                            oField.FieldFormat.NumericFormat.DecimalPlaces = Decimaref
                            oField.FieldFormat.NumericFormat.RoundingFormat = 11 - Decimaref
                            oField.FieldFormat.NumericFormat.DecimalPlaces = Decimaref
                        End If
                        '05-04-2007
                        If oField.FieldFormat.NumericFormat.DecimalPlaces > 5 Then
                            oField.FieldFormat.NumericFormat.DecimalPlaces = 2
                            oField.FieldFormat.NumericFormat.RoundingFormat = 9
                            oField.FieldFormat.NumericFormat.DecimalPlaces = 2
                        End If

                    End If

                End If

            Next
        Next

    End Function

    ''' <summary>
    ''' Finds the current culture's thousands and decimal separators. It formats 8001 with the
    ''' Standard format and takes the character after the 8 and after the first 1. A result of
    ''' 8.001,00 gives Miles "." and Decimales ",". If a digit is not found, that argument keeps its
    ''' previous value.
    ''' </summary>
    Public Sub DetSeparadores(ByRef Miles As String, ByRef Decimales As String)
        Dim MyNum As String
        Dim PosDecimales As Integer

        MyNum = Format("8001", "standard")
        PosDecimales = InStr(MyNum, "8")
        If PosDecimales > 0 Then
            Miles = Mid(MyNum, PosDecimales + 1, 1)
        End If
        PosDecimales = InStr(MyNum, "1")
        If PosDecimales > 0 Then
            Decimales = Mid(MyNum, PosDecimales + 1, 1)
        End If
    End Sub

End Class
