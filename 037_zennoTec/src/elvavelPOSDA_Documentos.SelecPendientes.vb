' Loads one stored document header that is still valid and approved into the shared Documento
' object, so it can be modified, voided or approved, and returns a status character: ReturnErr,
' ReturnVac or ReturnOk. The document key comes either from the first row of oDtProd or from the
' rows of dt1. That key fills placeholders in SQL text templates, which run through a single VSQL
' instance, and each column of the returned row is then copied onto Documento. For each header
' row, a second query on blob_documentos overwrites the matching AnalisisN fields with file names
' and builds a BAnalisisN descriptor. Documento's swNoValidaEnc and swValidaDocto flags are raised
' and lowered around the copy, and swValidaDocto is the only signal that a required price list was
' blank. Option Compare Text makes the = and Select Case string tests below case-insensitive.
Option Compare Text
Imports ElvavelGeneral.General
Imports System.Text
Imports System.Security.Cryptography
Imports ElvavelFIFO = brimeMex.brimeMex.FIFO
Imports ElvavelRevitaliza = brimeMex.brimeMex.Revitaliza
Imports brimeMex.brimeMex
Imports System.Data.SqlClient
Imports welreLix

Partial Public Class elvavelPOSDA_Documentos

    ' [Function] LoadDocumento2SelecPendientes
    Function LoadDocumento2SelecPendientes(dt1 As DataTable, DoctoPropio As Boolean, fechaSel As Date, Optional FechaDocto As Boolean = False) As Char

        '------------------------------------------------------------------------------------------------
        ' Purpose: Cargar los docto2 seleccionados para modificar, anular o aprobar
        '------------------------------------------------------------------------------------------------
        Dim sql As String
        Dim dr As DataRow
        Dim ds As New DataSet
        Dim dtB As DataTable
        ' Despite the name, drB holds the DataTable returned by the blob_documentos query, and
        ' drb2 walks its rows.
        Dim drB As DataTable
        Dim drb2 As DataRow
        Dim dsB As New DataSet
        Dim dr1 As DataRow
        ' One t_doc instance and one tsql builder serve both queries. Each query therefore starts
        ' with ClearParameter and with truncating tsql to zero length, so text from the previous
        ' query is not carried into the next one.
        Dim t_doc As New VSQL
        Dim tsql As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim dr3 As SqlDataReader
        ' LoadLp turns True only when oDtProd has rows. It then decides where the key comes from,
        ' skips the early price-list check in the loop, and makes the end of each iteration
        ' overwrite list, supplier and warehouse from oDtProd.
        Dim LoadLp As Boolean = False

        ' t_doc is opened on Documento.ConexionGL with the current Trans, and every query in this
        ' function then runs through that opened helper.
        t_doc.Open(Documento.ConexionGL, Trans)
        t_doc.ClearParameter()
        tsql.Remove(0, tsql.Length)
        ' The header query joins tipodocumento to read its emision flag. It uses a left join to
        ' ListaPrecio, so a document whose list has no match still comes back, with IdLisPrecio
        ' null. Only rows with Vigencia='S' and Aprobacion='S' qualify. SysStamp is FechaModif
        ' rendered by SQL Server style 121 (yyyy-mm-dd hh:mi:ss.mmm) and is later copied into
        ' Documento.SysStamp.
        sql = "SELECT d.* , convert(varchar(30), d.FechaModif, 121) SysStamp, t.emision, L.IdLisPrecio  " & _
              "FROM  tipodocumento t ,Documento d left join ListaPrecio L   " & _
              " on L.LisPrecio=d.ListaPrecio and l.Empresa='$Empresa$' " & _
              " WHERE   d.empresa = t.empresa and d.tipodocto=t.tipodocto and  d.Empresa = '$Empresa$' and d.TipoDocto = '$TipoDocto$' and " & _
              "d.CtaCte = '$CtaCte$' and d.Correlativo = '$Correlativo$'  and d.Vigencia='S' and d.Aprobacion='S'"

        ' Replace substitutes every occurrence, so the single call fills $Empresa$ in both the
        ' join condition and the WHERE clause.
        sql = Replace(sql, "$Empresa$", vb2Sql(Documento.Empresa, VariantType.String))

        ' tp1, crr and ctc are the document type, correlativo and account used as the key. ctc
        ' keeps its initial value unless dt1 supplies idctacte.
        Dim tp1 As String = ""
        Dim crr As String = ""
        Dim ctc As String = ""
        ' When oDtProd has rows, its first row provides the origin type and correlativo through
        ' tipodoctoorigen and Correlativoorigen. ctc is not set on this path.
        If Not IsNothing(oDtProd) Then
            If oDtProd.Rows.Count > 0 Then
                tp1 = oDtProd.Rows(0).Item("tipodoctoorigen").ToString
                crr = oDtProd.Rows(0).Item("Correlativoorigen").ToString

                LoadLp = True
            End If
        End If
        ' Each row of dt1 overwrites tp1 and crr, so with several selected rows only the last one
        ' is loaded; with two rows, the second row's key is the one queried. idctacte is read only
        ' when DoctoPropio is False.
        If Not LoadLp Then
            For Each dr1 In dt1.Rows
                tp1 = dr1.Item("tipodocto")
                crr = dr1.Item("Correlativo")
                If Not DoctoPropio Then
                    ctc = dr1.Item("idctacte")
                End If
            Next
        End If
        ' The key values are placed into the template as quoted strings, matching the quotes
        ' around each placeholder in the query text.
        sql = Replace(sql, "$TipoDocto$", vb2Sql(tp1, VariantType.String))
        sql = Replace(sql, "$CtaCte$", vb2Sql(ctc, VariantType.String))
        sql = Replace(sql, "$Correlativo$", vb2Sql(crr, VariantType.String))
        tsql.Append(sql)
        t_doc.tSql = tsql.ToString
        ' GetDataSet's result decides the outcome. Nothing gives ReturnErr, and a first table with
        ' no rows gives ReturnVac. Either way the function returns before Documento is touched.
        ds = t_doc.GetDataSet

        If IsNothing(ds) Then
            Return ReturnErr
        Else
            If ds.Tables(0).Rows.Count > 0 Then
            Else
                ' On the empty case the empty DataSet is exposed through ReturnDS, so callers can
                ' still inspect the result.
                ReturnDS = ds
                Return ReturnVac
            End If
        End If

        dtB = ds.Tables(0)
        If dtB.Rows.Count > 0 Then
            ' Every returned row is copied onto the same Documento fields, so if more than one row
            ' matched, the last row's values remain.
            For Each dr In dtB.Rows
                ' swNoValidaEnc stays True while the header fields are assigned, and is set back
                ' to False only after the full copy, or when the required-list check below exits
                ' early.
                Documento.swNoValidaEnc = True
                ' fechaSel is the default for Fecha, FechaVcto and the book period. PeriodoLibro
                ' is year times 100 plus month: year y with month 7 gives y*100+7, so the last two
                ' digits are the month.
                Documento.Fecha = fechaSel
                Documento.FechaVcto = fechaSel
                Documento.PeriodoLibro = Year(Documento.Fecha) * 100 + Month(Documento.Fecha)

                ' With FechaDocto the stored Fecha and PeriodoLibro replace the fechaSel defaults,
                ' and FechaVcto takes the stored Fecha as well.
                If FechaDocto Then
                    Documento.Fecha = Sql2Vb(dr.Item("Fecha"), VariantType.Date)
                    Documento.FechaVcto = Documento.Fecha
                    Documento.PeriodoLibro = Sql2Vb(dr.Item("PeriodoLibro"), VariantType.Long)

                    ' For document types with a nonzero FactorInventario, the period must agree
                    ' with the date. If the stored period is y*100+1 but Fecha falls in month 2 of
                    ' year y, the period is recomputed as y*100+2.
                    If Curtipodocto.FactorInventario <> 0 Then
                        If Year(Documento.Fecha) * 100 + Month(Documento.Fecha) <> Documento.PeriodoLibro Then
                            Documento.PeriodoLibro = Year(Documento.Fecha) * 100 + Month(Documento.Fecha)
                        End If
                    End If
                End If


                ' ListaPrecioID comes from the left-joined IDLisPrecio column, so it reflects
                ' whatever Sql2Vb returns for a null when no price list matched.
                Documento.ListaPrecio = Sql2Vb(dr.Item("ListaPrecio"), VariantType.String)
                Documento.ListaPrecioID = Sql2Vb(dr.Item("IDLisPrecio"), VariantType.Long)
                Documento.Bodega = Sql2Vb(dr.Item("Bodega"), VariantType.String)
                Documento.CodLocal = Sql2Vb(dr.Item("Local"), VariantType.String)
                Documento.Vendedor = Sql2Vb(dr.Item("Vendedor"), VariantType.String)
                Documento.CentroCosto = Sql2Vb(dr.Item("CentroCosto"), VariantType.String)
                ' When the document type requires a price list and the stored one is blank, the
                ' loop stops with swValidaDocto False and swNoValidaEnc set back to False. The remaining
                ' header fields are not copied. The function still returns ReturnOk, so callers
                ' can only see this outcome through swValidaDocto. The check is skipped when
                ' LoadLp is set, because the list is replaced and checked again further down.
                If Not LoadLp And Curtipodocto.ListaPrecio And Documento.ListaPrecio = "" Then
                    Documento.swValidaDocto = False
                    Documento.swNoValidaEnc = False
                    Exit For
                End If

                ' AnalisisN is read from column AnalisisEN for N from 1 to 60. Fields 1 to 30 can
                ' be overwritten by the blob_documentos rows read next.
                Documento.Analisis = Sql2Vb(dr.Item("Analisis"), VariantType.String)
                Documento.Analisis1 = Sql2Vb(dr.Item("AnalisisE1"), VariantType.String)
                Documento.Analisis2 = Sql2Vb(dr.Item("AnalisisE2"), VariantType.String)
                Documento.Analisis3 = Sql2Vb(dr.Item("AnalisisE3"), VariantType.String)
                Documento.Analisis4 = Sql2Vb(dr.Item("AnalisisE4"), VariantType.String)
                Documento.Analisis5 = Sql2Vb(dr.Item("AnalisisE5"), VariantType.String)
                Documento.Analisis6 = Sql2Vb(dr.Item("AnalisisE6"), VariantType.String)
                Documento.Analisis7 = Sql2Vb(dr.Item("AnalisisE7"), VariantType.String)
                Documento.Analisis8 = Sql2Vb(dr.Item("AnalisisE8"), VariantType.String)
                Documento.Analisis9 = Sql2Vb(dr.Item("AnalisisE9"), VariantType.String)
                Documento.Analisis10 = Sql2Vb(dr.Item("AnalisisE10"), VariantType.String)
                Documento.Analisis11 = Sql2Vb(dr.Item("AnalisisE11"), VariantType.String)
                Documento.Analisis12 = Sql2Vb(dr.Item("AnalisisE12"), VariantType.String)
                Documento.Analisis13 = Sql2Vb(dr.Item("AnalisisE13"), VariantType.String)
                Documento.Analisis14 = Sql2Vb(dr.Item("AnalisisE14"), VariantType.String)
                Documento.Analisis15 = Sql2Vb(dr.Item("AnalisisE15"), VariantType.String)
                Documento.Analisis16 = Sql2Vb(dr.Item("AnalisisE16"), VariantType.String)
                Documento.Analisis17 = Sql2Vb(dr.Item("AnalisisE17"), VariantType.String)
                Documento.Analisis18 = Sql2Vb(dr.Item("AnalisisE18"), VariantType.String)
                Documento.Analisis19 = Sql2Vb(dr.Item("AnalisisE19"), VariantType.String)
                Documento.Analisis20 = Sql2Vb(dr.Item("AnalisisE20"), VariantType.String)
                Documento.Analisis21 = Sql2Vb(dr.Item("AnalisisE21"), VariantType.String)
                Documento.Analisis22 = Sql2Vb(dr.Item("AnalisisE22"), VariantType.String)
                Documento.Analisis23 = Sql2Vb(dr.Item("AnalisisE23"), VariantType.String)
                Documento.Analisis24 = Sql2Vb(dr.Item("AnalisisE24"), VariantType.String)
                Documento.Analisis25 = Sql2Vb(dr.Item("AnalisisE25"), VariantType.String)
                Documento.Analisis26 = Sql2Vb(dr.Item("AnalisisE26"), VariantType.String)
                Documento.Analisis27 = Sql2Vb(dr.Item("AnalisisE27"), VariantType.String)
                Documento.Analisis28 = Sql2Vb(dr.Item("AnalisisE28"), VariantType.String)
                Documento.Analisis29 = Sql2Vb(dr.Item("AnalisisE29"), VariantType.String)
                Documento.Analisis30 = Sql2Vb(dr.Item("AnalisisE30"), VariantType.String)
                Documento.Analisis31 = Sql2Vb(dr.Item("AnalisisE31"), VariantType.String)
                Documento.Analisis32 = Sql2Vb(dr.Item("AnalisisE32"), VariantType.String)
                Documento.Analisis33 = Sql2Vb(dr.Item("AnalisisE33"), VariantType.String)
                Documento.Analisis34 = Sql2Vb(dr.Item("AnalisisE34"), VariantType.String)
                Documento.Analisis35 = Sql2Vb(dr.Item("AnalisisE35"), VariantType.String)
                Documento.Analisis36 = Sql2Vb(dr.Item("AnalisisE36"), VariantType.String)
                Documento.Analisis37 = Sql2Vb(dr.Item("AnalisisE37"), VariantType.String)
                Documento.Analisis38 = Sql2Vb(dr.Item("AnalisisE38"), VariantType.String)
                Documento.Analisis39 = Sql2Vb(dr.Item("AnalisisE39"), VariantType.String)
                Documento.Analisis40 = Sql2Vb(dr.Item("AnalisisE40"), VariantType.String)
                Documento.Analisis41 = Sql2Vb(dr.Item("AnalisisE41"), VariantType.String)
                Documento.Analisis42 = Sql2Vb(dr.Item("AnalisisE42"), VariantType.String)
                Documento.Analisis43 = Sql2Vb(dr.Item("AnalisisE43"), VariantType.String)
                Documento.Analisis44 = Sql2Vb(dr.Item("AnalisisE44"), VariantType.String)
                Documento.Analisis45 = Sql2Vb(dr.Item("AnalisisE45"), VariantType.String)
                Documento.Analisis46 = Sql2Vb(dr.Item("AnalisisE46"), VariantType.String)
                Documento.Analisis47 = Sql2Vb(dr.Item("AnalisisE47"), VariantType.String)
                Documento.Analisis48 = Sql2Vb(dr.Item("AnalisisE48"), VariantType.String)
                Documento.Analisis49 = Sql2Vb(dr.Item("AnalisisE49"), VariantType.String)
                Documento.Analisis50 = Sql2Vb(dr.Item("AnalisisE50"), VariantType.String)
                Documento.Analisis51 = Sql2Vb(dr.Item("AnalisisE51"), VariantType.String)
                Documento.Analisis52 = Sql2Vb(dr.Item("AnalisisE52"), VariantType.String)
                Documento.Analisis53 = Sql2Vb(dr.Item("AnalisisE53"), VariantType.String)
                Documento.Analisis54 = Sql2Vb(dr.Item("AnalisisE54"), VariantType.String)
                Documento.Analisis55 = Sql2Vb(dr.Item("AnalisisE55"), VariantType.String)
                Documento.Analisis56 = Sql2Vb(dr.Item("AnalisisE56"), VariantType.String)
                Documento.Analisis57 = Sql2Vb(dr.Item("AnalisisE57"), VariantType.String)
                Documento.Analisis58 = Sql2Vb(dr.Item("AnalisisE58"), VariantType.String)
                Documento.Analisis59 = Sql2Vb(dr.Item("AnalisisE59"), VariantType.String)
                Documento.Analisis60 = Sql2Vb(dr.Item("AnalisisE60"), VariantType.String)

                '============== Asociado con blob_documentacion ===============

                '' --Tabla de Analisis

                'ACA SE GRABA EL ANALISIS1 Analisis 2 .... EN EL DOCUMENTO CORRESPONDIENTE
                t_doc.ClearParameter()
                ' The attachment query runs once per header row and uses the same tp1 and crr key
                ' as the header query, not values read from dr.
                tsql.Remove(0, tsql.Length)
                ' Unlike the header query, $Correlativo$ here is unquoted and is substituted
                ' through vb2Sql as a Long, so the key is expected to be numeric.
                sql = "Select * from blob_documentos where empresa = '$Empresa$' and tipodocto ='$Tipodocto$' and correlativo = $Correlativo$ "
                sql = Replace(sql, "$Empresa$", vb2Sql(Documento.Empresa, VariantType.String))
                sql = Replace(sql, "$TipoDocto$", vb2Sql(tp1, VariantType.String))
                sql = Replace(sql, "$Correlativo$", vb2Sql(crr, VariantType.Long))
                tsql.Append(sql)
                t_doc.tSql = tsql.ToString

                dsB = t_doc.GetDataSet
                ' A missing result here returns ReturnErr from inside the loop. Header fields
                ' already copied in this iteration stay on Documento, and swNoValidaEnc is left
                ' True.
                If IsNothing(dsB) Then
                    Return ReturnErr
                Else
                End If

                drB = dsB.Tables(0)
                ' When a document has no attachment rows, the AnalisisN values copied from the
                ' header columns are kept unchanged.
                If drB.Rows.Count > 0 Then
                    For Each drb2 In drB.Rows
                        ' Each blob row's Analisis tag selects which field to overwrite. Thanks to
                        ' Option Compare Text the match ignores case. Tags outside Analisis1 to
                        ' Analisis30 are ignored, and if two rows carry the same tag the later row
                        ' wins.
                        Select Case Sql2Vb(drb2("Analisis"), VariantType.String)
                            Case "Analisis1"
                                Documento.Analisis1 = Sql2Vb(drb2("fname"), VariantType.String)
                                ' BAnalisisN is a semicolon-separated descriptor. For tp1 "FC",
                                ' crr "15" and fname "a.pdf" it becomes
                                ' "TipoDoctoO=FC;CorrelativoO=15;Tipo=DP;Archivo=a.pdf".
                                Documento.BAnalisis1 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis2"
                                Documento.Analisis2 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis2 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis3"
                                Documento.Analisis3 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis3 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis4"
                                Documento.Analisis4 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis4 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis5"
                                Documento.Analisis5 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis5 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis6"
                                Documento.Analisis6 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis6 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis7"
                                Documento.Analisis7 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis7 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis8"
                                Documento.Analisis8 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis8 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis9"
                                Documento.Analisis9 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis9 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis10"
                                Documento.Analisis10 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis10 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis11"
                                Documento.Analisis11 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis11 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis12"
                                Documento.Analisis12 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis12 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis13"
                                Documento.Analisis13 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis13 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis14"
                                Documento.Analisis14 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis14 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis15"
                                Documento.Analisis15 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis15 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis16"
                                Documento.Analisis16 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis16 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis17"
                                Documento.Analisis17 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis17 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis18"
                                Documento.Analisis18 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis18 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis19"
                                Documento.Analisis19 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis19 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis20"
                                Documento.Analisis20 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis20 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis21"
                                Documento.Analisis21 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis21 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis22"
                                Documento.Analisis22 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis22 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis23"
                                Documento.Analisis23 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis23 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis24"
                                Documento.Analisis24 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis24 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis25"
                                Documento.Analisis25 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis25 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis26"
                                Documento.Analisis26 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis26 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis27"
                                Documento.Analisis27 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis27 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis28"
                                Documento.Analisis28 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis28 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis29"
                                Documento.Analisis29 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis29 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)
                            Case "Analisis30"
                                Documento.Analisis30 = Sql2Vb(drb2("fname"), VariantType.String)
                                Documento.BAnalisis30 = "TipoDoctoO=" + tp1 + ";CorrelativoO=" & crr & ";Tipo=DP" & ";Archivo=" & Sql2Vb(drb2("fname"), VariantType.String)

                        End Select


                    Next
                Else
                End If

                ' From here the rest of the header is copied, including location, currency,
                ' amounts in document, income and bimoneda terms, address, audit fields and
                ' approval data.
                Documento.Zona = Sql2Vb(dr.Item("Zona"), VariantType.String)
                Documento.CajaOrigen = Sql2Vb(dr.Item("Caja"), VariantType.String)
                Documento.TipoCta = Sql2Vb(dr.Item("TipoCta"), VariantType.String)
                ' swValidaDocto is False only while Moneda is assigned and is set to True
                ' immediately after. Any logic in Documento that reads this flag during the Moneda
                ' assignment therefore sees False.
                Documento.swValidaDocto = False
                Documento.Moneda = Sql2Vb(dr.Item("Moneda"), VariantType.String)
                Documento.swValidaDocto = True
                Documento.Paridad = Sql2Vb(dr.Item("Paridad"), VariantType.Double)
                ' ReferenciaExterna is reset to 0 and is not read from the stored row.
                Documento.ReferenciaExterna = 0
                Documento.Neto = Sql2Vb(dr.Item("Neto"), VariantType.Double)
                Documento.Subtotal = Sql2Vb(dr.Item("SubTotal"), VariantType.Double)
                Documento.total = Sql2Vb(dr.Item("Total"), VariantType.Double)
                Documento.NetoIngreso = Sql2Vb(dr.Item("NetoIngreso"), VariantType.Double)
                Documento.SubtotalIngreso = Sql2Vb(dr.Item("SubTotalIngreso"), VariantType.Double)
                Documento.totalIngreso = Sql2Vb(dr.Item("TotalIngreso"), VariantType.Double)
                Documento.TipoCtaCte = Sql2Vb(dr.Item("TipoCtaCte"), VariantType.String)
                Documento.Glosa = Sql2Vb(dr.Item("Glosa"), VariantType.String)
                ' The four comment columns are joined with no separator, in order from 1 to 4,
                ' into a single Comentario string.
                Documento.Comentario = Sql2Vb(dr.Item("Comentario1"), VariantType.String) & Sql2Vb(dr.Item("Comentario2"), VariantType.String) & Sql2Vb(dr.Item("Comentario3"), VariantType.String) & Sql2Vb(dr.Item("Comentario4"), VariantType.String)
                ' FechaEstado is set to today's date and Emitido is cleared, so these two fields
                ' describe the current load and not the stored state.
                Documento.FechaEstado = Now.Date
                Documento.Emitido = False
                Documento.Emision = Sql2Vb(dr.Item("Emision"), VariantType.Boolean)
                Documento.PorcentajeAsignado = Sql2Vb(dr.Item("PorcentajeAsignado"), VariantType.Double)
                Documento.Adjuntos = Sql2Vb(dr.Item("Adjuntos"), VariantType.Boolean)
                Documento.Direccion = Sql2Vb(dr.Item("Direccion"), VariantType.String)
                Documento.Ciudad = Sql2Vb(dr.Item("Ciudad"), VariantType.String)
                Documento.comuna = Sql2Vb(dr.Item("Comuna"), VariantType.String)
                Documento.EstadoDir = Sql2Vb(dr.Item("EstadoDir"), VariantType.String)
                Documento.pais = Sql2Vb(dr.Item("Pais"), VariantType.String)
                Documento.Contacto = Sql2Vb(dr.Item("Contacto"), VariantType.String)
                Documento.FechaModif = Sql2Vb(dr.Item("FechaModif"), VariantType.Date)
                Documento.FechaUModif = Sql2Vb(dr.Item("FechaUModif"), VariantType.Date)
                Documento.UsuarioModif = Sql2Vb(dr.Item("UsuarioModif"), VariantType.String)
                Documento.SysStamp = Sql2Vb(dr.Item("SysStamp"), VariantType.String)
                Documento.PagoDocto = Sql2Vb(dr.Item("Pago"), VariantType.Double)
                Documento.Donacion = Sql2Vb(dr.Item("Donacion"), VariantType.Double)
                Documento.DrCondPago = Sql2Vb(dr.Item("drcondpago"), VariantType.Double)
                Documento.PorcDr1 = Sql2Vb(dr.Item("PorcDr1"), VariantType.Double)
                Documento.PorcDr2 = Sql2Vb(dr.Item("PorcDr2"), VariantType.Double)
                Documento.PorcDr3 = Sql2Vb(dr.Item("PorcDr3"), VariantType.Double)
                Documento.PorcDr4 = Sql2Vb(dr.Item("PorcDr4"), VariantType.Double)
                Documento.ParidadAdic = Sql2Vb(dr.Item("Paridadadic"), VariantType.Double)
                ' A stored paridadbimoneda of zero leaves the value already on Documento in place,
                ' and any nonzero stored value replaces it.
                Documento.ParidadBimoneda = IIf(Sql2Vb(dr.Item("paridadbimoneda"), VariantType.Double) = 0, Documento.ParidadBimoneda, Sql2Vb(dr.Item("paridadbimoneda"), VariantType.Double))
                Documento.NetoBimoneda = Sql2Vb(dr.Item("NetoBimoneda"), VariantType.Double)
                Documento.SubTotalBimoneda = Sql2Vb(dr.Item("SubTotalBimoneda"), VariantType.Double)
                Documento.TotalBimoneda = Sql2Vb(dr.Item("TotalBimoneda"), VariantType.Double)
                Documento.UsuarioAprueb = Sql2Vb(dr.Item("UsuarioAprueba"), VariantType.String)
                ' The stored approval date is compared with the default 01/01/1900 before
                ' assignment, and the next line reformats FechaAprueb with the short date format.
                Documento.FechaAprueb = IIf(Sql2Vb(dr.Item("fechaaprueba"), VariantType.Date) = "01/01/1900", "01/01/1900", Sql2Vb(dr.Item("fechaaprueba"), VariantType.Date))
                Documento.FechaAprueb = Format(Documento.FechaAprueb, "SHort Date")

                ' After a full copy the validation flag is on, the document is marked BNuevo, and
                ' swNoValidaEnc is cleared to end the unvalidated-header window opened at the top
                ' of the loop.
                Documento.swValidaDocto = True
                Documento.BNuevo = True
                Documento.swNoValidaEnc = False

                ' On the oDtProd path, the price list, supplier, account and warehouse are taken
                ' from oDtProd's first row, overwriting what the stored header supplied. The
                ' account is forced to the PROVEEDOR type.
                If LoadLp Then
                    Documento.ListaPrecio = Sql2Vb(oDtProd.Rows(0).Item("lp"), VariantType.String)
                    Documento.Proveedor = Sql2Vb(oDtProd.Rows(0).Item("Prov").ToString, VariantType.String)
                    ' Proveedor and IdCtacte are both filled from the same Prov column.
                    Documento.IdCtacte = Sql2Vb(oDtProd.Rows(0).Item("Prov").ToString, VariantType.String)
                    Documento.Bodega = Sql2Vb(oDtProd.Rows(0).Item("Bod").ToString, VariantType.String)
                    Documento.TipoCtaCte = "PROVEEDOR"
                    ' This is the deferred price-list check for the oDtProd path. swNoValidaEnc
                    ' was already cleared above, so only swValidaDocto signals the failure, and
                    ' the function still returns ReturnOk.
                    If Curtipodocto.ListaPrecio And Documento.ListaPrecio = "" Then
                        Documento.swValidaDocto = False
                        Exit For
                    End If
                End If

            Next
        End If


        ' ReturnOk is returned when the loop ends normally and also after either Exit For. Callers
        ' must check Documento.swValidaDocto to tell whether a required price list was missing.
        Return ReturnOk

    End Function

End Class
