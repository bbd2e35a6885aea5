Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class DBTable


    ''' <summary>
    ''' Maps a column number to one filter field as text. The getter returns the stored field, and
    ''' the setter converts the text through Text2Vb before storing it.
    ''' </summary>
    Default Public Property TextValue(ByVal Column As Integer) As String
        Get
            ' Column numbers outside 1 to 42 match no case, so the getter returns Nothing and the
            ' setter leaves every field unchanged.
            Select Case Column
                Case 1 : TextValue = Periodo
                Case 2 : TextValue = Periodof
                Case 3 : TextValue = Producto
                Case 4 : TextValue = ClaseDocto
                Case 5 : TextValue = TipoDocto
                Case 6 : TextValue = CliProv
                Case 7 : TextValue = ClaseFol
                Case 8 : TextValue = NroDoctoIni
                Case 9 : TextValue = NroDoctoFin
                Case 10 : TextValue = FechaFin
                Case 11 : TextValue = FechaIni
                Case 12 : TextValue = TipoProd
                Case 13 : TextValue = Cliente
                Case 14 : TextValue = Proveedor
                Case 15 : TextValue = ProdIni
                Case 16 : TextValue = ProdFin
                Case 17 : TextValue = DoctoPropio
                Case 18 : TextValue = CliIni
                Case 19 : TextValue = CliFin
                Case 20 : TextValue = ProvIni
                Case 21 : TextValue = ProvFin
                Case 22 : TextValue = CcostoIni
                Case 23 : TextValue = CcostoFin
                Case 24 : TextValue = VendIni
                Case 25 : TextValue = VendFin
                Case 26 : TextValue = CompraIni
                Case 27 : TextValue = CompraFin
                Case 28 : TextValue = LocalIni
                Case 29 : TextValue = LocalFin
                Case 30 : TextValue = ZonaIni
                Case 31 : TextValue = ZonaFin
                Case 32 : TextValue = CFGColocaTipodocto
                Case 33 : TextValue = AnalIni
                ' Cases are matched by value, so listing 36 and 37 ahead of 34 and 35 changes
                ' nothing.
                Case 36 : TextValue = ConceptoA
                Case 37 : TextValue = ConceptoB
                Case 34 : TextValue = CondicionA
                Case 35 : TextValue = CondicionB
                Case 38 : TextValue = ValorA
                Case 39 : TextValue = ValorB
                Case 40 : TextValue = Logico
                Case 41 : TextValue = TipoCtaCte
                Case 42
                    ' Vigencia holds S, N or empty. Any other stored value matches no case, and
                    ' the getter returns Nothing.
                    Select Case Vigencia
                        Case "S" : TextValue = "Vigente"
                        Case "N" : TextValue = "No Vigente"
                        Case "" : TextValue = ""
                    End Select
            End Select
        End Get

        Set(ByVal Value As String)
            ' Text2Vb fills VbValue ByRef.
            Dim VbValue As Object
            Select Case Column
                ' String conversions only trim and cut, so their result is not checked. The last
                ' argument is a maximum length: with 40, only the first 40 characters of the
                ' trimmed text are kept.
                Case 1 : Call Text2Vb(Value, vbString, VbValue, 40) : Periodo = VbValue
                Case 2 : Call Text2Vb(Value, vbString, VbValue, 40) : Periodof = VbValue
                ' With no size given, the trimmed text is kept at full length.
                Case 3 : Call Text2Vb(Value, vbString, VbValue) : Producto = VbValue
                Case 4 : Call Text2Vb(Value, vbString, VbValue, 40) : ClaseDocto = VbValue
                Case 5 : Call Text2Vb(Value, vbString, VbValue, 40) : TipoDocto = VbValue
                Case 6 : Call Text2Vb(Value, vbString, VbValue) : CliProv = VbValue
                Case 7 : Call Text2Vb(Value, vbString, VbValue) : ClaseFol = VbValue
                Case 8 : Call Text2Vb(Value, vbString, VbValue, 40) : NroDoctoIni = VbValue
                Case 9 : Call Text2Vb(Value, vbString, VbValue, 40) : NroDoctoFin = VbValue
                ' A date that fails to convert shows a warning and exits, so FechaFin keeps its
                ' previous value.
                Case 10 : If Text2Vb(Value, vbDate, VbValue) = False Then MsgBox("Fecha Final inválido(a)", MsgBoxStyle.Exclamation) : Exit Property Else FechaFin = VbValue
                Case 11 : If Text2Vb(Value, vbDate, VbValue) = False Then MsgBox("Fecha Inicial inválido(a)", MsgBoxStyle.Exclamation) : Exit Property Else FechaIni = VbValue
                Case 12 : Call Text2Vb(Value, vbString, VbValue, 40) : TipoProd = VbValue
                Case 13 : Call Text2Vb(Value, vbString, VbValue) : Cliente = VbValue
                Case 14 : Call Text2Vb(Value, vbString, VbValue) : Proveedor = VbValue
                Case 15 : Call Text2Vb(Value, vbString, VbValue, 40) : ProdIni = VbValue
                Case 16 : Call Text2Vb(Value, vbString, VbValue, 40) : ProdFin = VbValue
                Case 17 : Call Text2Vb(Value, vbString, VbValue) : DoctoPropio = VbValue
                Case 18 : Call Text2Vb(Value, vbString, VbValue, 40) : CliIni = VbValue
                Case 19 : Call Text2Vb(Value, vbString, VbValue, 40) : CliFin = VbValue
                Case 20 : Call Text2Vb(Value, vbString, VbValue, 40) : ProvIni = VbValue
                Case 21 : Call Text2Vb(Value, vbString, VbValue, 40) : ProvFin = VbValue
                Case 22 : Call Text2Vb(Value, vbString, VbValue, 40) : CcostoIni = VbValue
                Case 23 : Call Text2Vb(Value, vbString, VbValue, 40) : CcostoFin = VbValue
                Case 24 : Call Text2Vb(Value, vbString, VbValue, 40) : VendIni = VbValue
                Case 25 : Call Text2Vb(Value, vbString, VbValue, 40) : VendFin = VbValue
                Case 26 : Call Text2Vb(Value, vbString, VbValue, 40) : CompraIni = VbValue
                Case 27 : Call Text2Vb(Value, vbString, VbValue, 40) : CompraFin = VbValue
                Case 28 : Call Text2Vb(Value, vbString, VbValue, 40) : LocalIni = VbValue
                Case 29 : Call Text2Vb(Value, vbString, VbValue, 40) : LocalFin = VbValue
                Case 30 : Call Text2Vb(Value, vbString, VbValue, 40) : ZonaIni = VbValue
                Case 31 : Call Text2Vb(Value, vbString, VbValue, 40) : ZonaFin = VbValue
                ' Size 1 keeps only the first character, so "Si" is stored as "S".
                Case 32 : Call Text2Vb(Value, vbString, VbValue, 1) : CFGColocaTipodocto = VbValue
                Case 33
                    Call Text2Vb(Value, vbString, VbValue, 40)
                    AnalIni = VbValue
                    ' Besides AnalIni, this also sets TipoCtaCte, so whichever of column 33 or 41
                    ' is set last decides it. For "Cliente" or "Proveedor" it takes that text, and
                    ' any other text clears it.
                    If VbValue = "Cliente" Or Value = "Proveedor" Then
                        TipoCtaCte = VbValue
                    Else
                        TipoCtaCte = ""
                    End If
                Case 36 : Call Text2Vb(Value, vbString, VbValue, 40) : ConceptoA = VbValue
                Case 37 : Call Text2Vb(Value, vbString, VbValue, 40) : ConceptoB = VbValue
                Case 34 : Call Text2Vb(Value, vbString, VbValue, 40) : CondicionA = VbValue
                Case 35 : Call Text2Vb(Value, vbString, VbValue, 40) : CondicionB = VbValue
                Case 38 : Call Text2Vb(Value, vbString, VbValue, 40) : ValorA = VbValue
                Case 39 : Call Text2Vb(Value, vbString, VbValue, 40) : ValorB = VbValue
                Case 40
                    ' Only the exact text "S" gives True; "s", "N" or empty all give False.
                    Call Text2Vb(Value, vbBoolean, VbValue) : Logico = VbValue
                Case 41
                    Call Text2Vb(Value, vbString, VbValue, 40)
                    ' Column 41 writes only TipoCtaCte, and text such as "Otro" stores empty.
                    If Value = "Cliente" Or Value = "Proveedor" Then
                        TipoCtaCte = VbValue
                    Else
                        TipoCtaCte = ""
                    End If
                Case 42
                    If Text2Vb(Value, vbString, VbValue) = False Then Exit Property
                    Select Case VbValue
                        Case "Vigente"
                            VbValue = "S"
                        Case "No Vigente"
                            VbValue = "N"
                        Case "(Todos)"
                            VbValue = ""
                    End Select
                    Vigencia = VbValue
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Converts text to the type named by VbType and puts the result in VbValue, returning True.
    ''' Any conversion error jumps to the label, so the function returns its default False and
    ''' VbValue keeps what it had.
    ''' </summary>
    Function Text2Vb(ByVal TextValue As String, ByVal VbType As Integer, _
        ByRef VbValue As Object, Optional ByVal Size As Integer = -1) As Boolean
        On Error GoTo Err_Text2Vb
        Select Case VbType
            ' For example, " abcd " with Size 2 becomes "ab". A Size of -1 or 0 skips the cut.
            Case vbString : VbValue = Trim(TextValue) : If Size > 0 Then VbValue = Left(VbValue, Size)
            ' Empty text is converted as "0", so "" gives 0 instead of an error. Text like "x"
            ' raises an error, and the function returns False.
            Case vbDouble : VbValue = CDbl(IIf(TextValue = "", "0", TextValue))
            ' Both integer kinds go through CLng, so the result is a Long either way; "12.6" gives
            ' 13.
            Case vbLong, vbInteger : VbValue = CLng(IIf(TextValue = "", "0", TextValue))
            ' Empty text is converted from "0" here too. An unparseable date raises an error and
            ' gives False.
            Case vbDate : VbValue = CDate(IIf(TextValue = "", "0", TextValue))
            Case vbBoolean : VbValue = (TextValue = "S")
            Case Else : VbValue = TextValue
        End Select
        Text2Vb = True
        Exit Function
' Reached only on error. No statement follows the label, so the result stays False.
Err_Text2Vb:
    End Function


    ''' <summary>
    ''' Builds the SQL for the report chosen by reportName, fills its tokens from the filter fields,
    ''' runs it, and loads the rows into the matching Crystal report file. Returns -1 for no data or
    ''' a memory failure and Err.Number for an invalid cast. On success the function value is not
    ''' assigned, so it returns 0.
    ''' </summary>
    Function CR_ProcessReport() As Long

        ' Created first because ParametroSql adds parameters to this command while the text is
        ' still being built. CommandText is set only once every token is replaced.
        Dim cm As New SqlCommand
        Dim cn As ADODB.Connection
        Dim da As OleDbDataAdapter
        Dim dt As DataTable
        Dim reportSource As Integer

        Dim rs As ADODB.Recordset
        Dim myPeriod As String
        Dim tieneCosteoPromedio As Boolean

        Dim myPeriodOrigenini As String
        Dim myPeriodOrigenfin As String
        Dim myFiltroA As String

        Dim filtro As String

        'variables estadisticas
        Dim myCriteriosDocto As String
        Dim myCriteriosDocto2 As String
        Dim myTabla As String
        Dim myTabla2 As String


        Try

            ' Dates are passed as dd/MM/yyyy text. The two period variables later serve as the
            ' range for the temporary stock tables in the Compra, Materia Prima, Documentos
            ' Valorizado and Detallado por Orden branches, while Inventario uses FechaIni and
            ' FechaFin directly.
            BuscaApertura(Format(FechaIni, "dd/MM/yyyy").ToString, Format(FechaFin, "dd/MM/yyyy").ToString, myPeriodOrigenini, myPeriodOrigenfin)

            myFiltroA = DecodeFiltroA(False)

            ' These tests are not exclusive. A name containing several of the keys runs each
            ' matching branch, and filtro keeps the query from the last one. Each builder receives
            ' the four fragment variables ByRef.
            If InStr(reportName, "Inventario") > 0 Then
                CreaTablaTemporalStock(FechaIni, FechaFin)
                tieneCosteoPromedio = BuscarTipoCosteo()
                ArmaSelectTomaInventario(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, tieneCosteoPromedio)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, True)
            End If
            If InStr(reportName, "Secuencia Documentos") > 0 Then
                ArmaSelectSecuenciaDocto(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, False)
            End If
            If InStr(reportName, "Tipo Documento") > 0 Then
                ArmaSelectListadoDocto(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, False)
            End If
            If InStr(reportName, "Foliacion") > 0 Then
                filtro = ArmaSelectCorrClaseFol()
            End If
            If InStr(reportName, "Compra") > 0 Then
                CreaTablaTemporalStock(myPeriodOrigenini, myPeriodOrigenfin)
                ArmaSelectDoctoValorizado(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, False)
            End If

            ' Names containing "Kit Virtual" are left to the next block, so a kit margin report
            ' gets only the kit query.
            If InStr(reportName, "Margen") > 0 And InStr(reportName, "Kit Virtual") = 0 Then
                If InStr(reportName, "Analisis Margen por Clientes") > 0 Then
                    filtro = Select_Reportemargen()
                Else
                    filtro = ArmaSelectAnalisisMargen()
                End If
            End If

            If InStr(reportName, "Kit Virtual") > 0 Then
                filtro = ArmaSelectAnalisisMargenKit()
            End If

            If InStr(reportName, "Materia Prima") > 0 Then
                CreaTablaTemporalStock(myPeriodOrigenini, myPeriodOrigenfin)
                CreaTablaTemporalStockP(myPeriodOrigenini, myPeriodOrigenfin)
                ' tieneCosteoPromedio is assigned only in the Inventario branch, so here it is
                ' False unless the name also contains "Inventario".
                ArmaSelectDoctoMateriaPrima(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, tieneCosteoPromedio)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, False)
            End If

            If InStr(reportName, "Saldo de Documentos") > 0 Then

                ArmaSelectProdPendientes(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2)
                filtro = ArmaSelect(myCriteriosDocto, myCriteriosDocto2, myTabla, myTabla2, False)
            End If

            If InStr(reportName, "Documentos Valorizado") > 0 Then
                CreaTablaTemporalStock(myPeriodOrigenini, myPeriodOrigenfin)
                CreaTablaTemporalStockP(myPeriodOrigenini, myPeriodOrigenfin)
                ' This builder fills only the first fragment, which becomes the whole query
                ' without going through ArmaSelect.
                ArmaSelectDoctoValorizado2(myCriteriosDocto)
                filtro = myCriteriosDocto
            End If
            If InStr(reportName, "Detallado por Orden") > 0 Then
                CreaTablaTemporalStock(myPeriodOrigenini, myPeriodOrigenfin)
                CreaTablaTemporalStockP(myPeriodOrigenini, myPeriodOrigenfin)
                filtro = ArmaSelectConsumoOrdenP()
            End If

            ' The four fragments go in through $PSELECT$, $PFROM$, $PWHERE$ and $PGROUP$, in the
            ' same order as they were passed to the builders.
            filtro = Replace(filtro, "$EMPRESA$", MyAudit.empresa)
            filtro = Replace(filtro, "$FECHAFIN$", Format(FechaFin, "dd/MM/yyyy"))
            filtro = Replace(filtro, "$FECHAINI$", Format(FechaIni, "dd/MM/yyyy"))
            filtro = Replace(filtro, "$USER$", UCase(MyAudit.Usuario))
            filtro = Replace(filtro, "$PSELECT$", myCriteriosDocto)
            filtro = Replace(filtro, "$PFROM$", myCriteriosDocto2)
            filtro = Replace(filtro, "$PWHERE$", myTabla)
            filtro = Replace(filtro, "$PGROUP$", myTabla2)
            ' Every backslash in the text built so far becomes a line break, including any inside
            ' values already inserted. Values replaced after this line keep their backslashes.
            filtro = Replace(filtro, "\", vbCrLf)
            ' $USER$ and $EMPRESA$ are replaced a second time because the fragments inserted just
            ' above can carry these tokens themselves, such as the numeroorigen subquery of the
            ' sequence listing.
            filtro = Replace(filtro, "$USER$", UCase(MyAudit.Usuario))
            filtro = Replace(filtro, "$EMPRESA$", MyAudit.empresa)

            ' What the user types in the filter boxes goes to the query as parameters; the rest is
            ' text that the program builds itself.
            filtro = ParametroSql(filtro, cm, "CliIni", CliIni)
            ' Each ParametroSql call binds only a quoted '$name$' token. The Replace calls between
            ' them put their value into the SQL text as it is.
            filtro = ParametroSql(filtro, cm, "CliFin", CliFin)
            filtro = Replace(filtro, "$CliProv$", CliProv)
            filtro = ParametroSql(filtro, cm, "ProvIni", ProvIni)
            filtro = ParametroSql(filtro, cm, "ProvFin", ProvFin)
            filtro = ParametroSql(filtro, cm, "CcostoIni", CcostoIni)
            filtro = ParametroSql(filtro, cm, "CcostoFin", CcostoFin)
            filtro = ParametroSql(filtro, cm, "VendIni", VendIni)
            filtro = ParametroSql(filtro, cm, "VendFin", VendFin)
            filtro = ParametroSql(filtro, cm, "CompraIni", CompraIni)
            filtro = ParametroSql(filtro, cm, "CompraFin", CompraFin)
            filtro = ParametroSql(filtro, cm, "LocalIni", LocalIni)
            filtro = ParametroSql(filtro, cm, "LocalFin", LocalFin)
            filtro = ParametroSql(filtro, cm, "ZonaIni", ZonaIni)
            filtro = ParametroSql(filtro, cm, "ZonaFin", ZonaFin)
            filtro = Replace(filtro, "$FechaEntregaIni$", FechaEntregaIni)
            filtro = Replace(filtro, "$FechaEntregaFin$", FechaEntregaFin)
            filtro = Replace(filtro, "$AnalIni$", AnalIni)

            filtro = Replace(filtro, "$Periodo$", myPeriod)
            filtro = ParametroSql(filtro, cm, "PeriodoIni", Periodo)
            filtro = ParametroSql(filtro, cm, "PeriodoFin", Periodof)
            filtro = ParametroSql(filtro, cm, "TipoDocto", TipoDocto)
            filtro = Replace(filtro, "$Sistema$", Producto)
            filtro = ParametroSql(filtro, cm, "NroDoctoIni", NroDoctoIni)
            filtro = ParametroSql(filtro, cm, "NroDoctoFin", NroDoctoFin)

            filtro = ParametroSql(filtro, cm, "TipoProd", TipoProd)
            filtro = ParametroSql(filtro, cm, "ClaseDocto", ClaseDocto)
            filtro = ParametroSql(filtro, cm, "ProdIni", ProdIni)
            filtro = ParametroSql(filtro, cm, "ProdFin", ProdFin)
            ' The & is removed from Producto only for $Producto$; $Sistema$ above receives it
            ' unchanged.
            filtro = Replace(filtro, "$Producto$", Replace(Producto, "&", ""))
            filtro = Replace(filtro, "$FiltroA$", myFiltroA)
            filtro = Replace(filtro, "$USRRALTAREN$", UsrRaltaren)

            If Vigencia <> "S" And Vigencia <> "N" Then
                filtro = Replace(filtro, "$Estado$", "")
            Else
                filtro = Replace(filtro, "$Estado$", IIf(Vigencia = "S", " and d.vigencia='S'", " and d.vigencia='N'"))
            End If

            Report = New ReportDocument

            rs = New ADODB.Recordset
            cn = New ADODB.Connection
            ' A timeout of 0 lets both the ADO connection and the SqlCommand wait without limit on
            ' long reports.
            cn.CommandTimeout = 0
            cn.Open(conODBC.Connect)
            cm.CommandText = filtro
            ' The query runs on oConexion through the SqlCommand. In this method, the ODBC
            ' connection cn is used only by CR_UnBoundReport.
            cm.Connection = oConexion
            cm.CommandTimeout = 0
            Call New SqlDataAdapter(cm).Fill(rs)
            'Se crea objeto dt como Nuevo DataTable
            dt = New DataTable("Recordset")
            da = New System.Data.OleDb.OleDbDataAdapter

            'Envia los datos de RS a DT
            Try
                dt.Merge(rs)

                ' An empty result returns -1 before the report file is loaded, and Finally still
                ' closes rs and cn.
                If dt.Rows.Count = 0 Then
                    MsgBox("No existen datos para la consulta seleccionada.", MsgBoxStyle.Information, "Raltaren ERP - Comercial")
                    CR_ProcessReport = -1
                    Exit Function
                End If

                ' For example, reportName "Secuencia Documentos" loads
                ' StartupPath\reportes\<trimmed StrAplicacionExe>\Secuencia Documentos.rpt. The
                ' file name must therefore match reportName exactly.
                Report.Load((Application.StartupPath & "\reportes\" & Trim(StrAplicacionExe) & "\" & reportName & ".rpt"))
                reportSource = CR_UnBoundReport(Report, cn)

                ' The table is bound and the report refreshed only when Logon returns True.
                ' Formatting runs either way.
                If Logon(Report, StrServer, StrDB, StrUsrFlex, StrPwdFlex) = True Then
                    Report.SetDataSource(dt)
                    Report.Refresh()
                End If

                reportSource = CR_FormatReport(Report)

            Catch ex As System.OutOfMemoryException
                ' Reached only for OutOfMemoryException. The outer handler catches only
                ' InvalidCastException, so any other exception leaves the function once Finally
                ' has run.
                MsgBox("Ha ocurrido un error de memoria dado por el gran volumen de datos consultado, es recomendable aplicar filtros para reducir la cantidad de datos.", MsgBoxStyle.Exclamation, "Informe")
                CR_ProcessReport = -1
            End Try

        Catch ex As System.InvalidCastException
            ' The exception's code is available through Err.Number, so the caller receives it as
            ' the function value.
            CR_ProcessReport = Err.Number
            MsgBox("Error : En la generación del reporte : " & ex.ToString)
        Finally
            ' Each object is closed only if it exists and is still open, so an early exit before
            ' opening does not fail here.
            If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            If Not cn Is Nothing AndAlso cn.State <> ADODB.ObjectStateEnum.adStateClosed Then cn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Puts a typed filter value into the command as parameter @nombre in place of its quoted token
    ''' '$nombre$', so a quote or SQL text in it stays a value.
    ''' </summary>
    Private Function ParametroSql(ByVal sql As String, ByVal cm As SqlCommand, ByVal nombre As String, ByVal valor As String) As String
        ' Only the quoted form counts: "c >= '$CliIni$'" becomes "c >= @CliIni ". A bare $CliIni$
        ' is left untouched, and no parameter is added when the quoted token is absent.
        If InStr(sql, "'$" & nombre & "$'") = 0 Then Return sql
        ' A Nothing value is sent as empty text, so the parameter never carries DBNull. Every
        ' occurrence of the token shares this one parameter.
        cm.Parameters.AddWithValue("@" & nombre, If(valor, ""))
        ' The trailing space keeps the parameter name apart from any text that followed the
        ' closing quote.
        Return Replace(sql, "'$" & nombre & "$'", "@" & nombre & " ")
    End Function

End Class
