' Fills the per-slot attachment fields of one document line from stored rows. The method builds a
' query against blob_documentosD for a company, document type, correlative, product and line. It
' runs the query through the VSQL helper on the class's Documento connection and Trans
' transaction. Each returned file name is copied into the matching Analisis1 to Analisis30
' property of the passed line, and a key=value descriptor goes into the paired BAnalisis property.
' Option Compare Text makes both the placeholder Replace calls and the Select Case on the slot
' name compare without regard to letter case, and the query template relies on that.
Option Compare Text

Imports welreLix
Imports elvavelCommonDataAccess
Imports ElvavelGeneral
Imports System.Data.SqlClient
Imports System.Math


Imports System.Text
Imports brimeMex

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' ProductoI receives the results: only its AnalisisN and BAnalisisN properties are written,
    ''' and it is not reassigned even though it is ByRef. td, cor, Producto and LineaOrigen select
    ''' the stored rows. The Char result is ReturnErr when no DataSet comes back and ReturnOk
    ''' otherwise, whether or not any row matched.
    ''' </summary>
    Public Function LoadPreviosInsertKitVirtual(ByRef ProductoI As brimeMex.brimeMex.IDocumentoD, td As String, cor As Long, Producto As String, LineaOrigen As Double) As Char

        Dim SQL As New VSQL
        Dim Dr As DataRow
        Dim DsPrevio As DataSet
        Dim DtPrevio As DataTable

        Dim sqlr As SqlDataReader
        Dim tSql As String
        Dim SB As New StringBuilder

        DsPrevio = New DataSet

        ' Documento must already be set before this call, since its ConexionGL is read here. The
        ' class-level Trans is handed to the helper along with the connection.
        SQL.Open(Documento.ConexionGL, Trans)
        SQL.ClearParameter()
        SB.Remove(0, SB.Length)

        tSql = "Select * from documentod where empresa='$Empresa$' and tipodocto='$KTipodocto$' and correlativo=$KCorrelativo$ and secuencia<0 and receta='$KReceta$' and secuenciakit=$KSecuenciaKit$"

        ' The $Empresa$, $Tipodocto$, $Correlativo$, $Producto$ and $Linea$ tokens are filled in
        ' below. The Replace calls spell $TipoDocto$ and $PRODUCTO$ with different letter case
        ' than the template. They still match only because Option Compare Text makes Replace
        ' compare as text, so removing that option would leave those tokens unreplaced in the
        ' query. The string tokens are already wrapped in quotes in the template, and the numeric
        ' ones are not.
        tSql = "Select * from blob_documentosD where empresa = '$Empresa$' and tipodocto ='$Tipodocto$' and correlativo = $Correlativo$ and producto ='$Producto$' and linea = $Linea$ "
        ' The company comes from the Documento object rather than from a parameter. The lookup is
        ' therefore scoped to the current document's company, while type, correlative, product and
        ' line come from the caller.
        tSql = Replace(tSql, "$Empresa$", Vb2Sql(Documento.Empresa, VariantType.String))
        tSql = Replace(tSql, "$TipoDocto$", Vb2Sql(td, VariantType.String))
        ' Each value is passed through Vb2Sql with a type hint, and the returned text is spliced
        ' straight into the statement in place of its token.
        tSql = Replace(tSql, "$Correlativo$", Vb2Sql(cor, VariantType.Long))
        tSql = Replace(tSql, "$PRODUCTO$", Vb2Sql(Producto, VariantType.String))
        ' LineaOrigen is a Double converted with the Double hint, so the comparison against the
        ' linea column uses the value as the caller passed it, fractional part included.
        tSql = Replace(tSql, "$Linea$", Vb2Sql(LineaOrigen, VariantType.Double))

        SB.Append(tSql)
        ' The finished statement reaches the helper only through tSql. GetDataSet then executes
        ' whatever text was assigned here.
        SQL.tSql = SB.ToString
        DsPrevio = SQL.GetDataSet

        ' A Nothing result from GetDataSet is treated as a failed query. ReturnErr is returned at
        ' once, and ProductoI is left exactly as the caller passed it.
        If Not IsNothing(DsPrevio) Then
        Else
            Return ReturnErr
        End If

        ' Only the first table of the result is read, since the single SELECT yields one result
        ' set.
        DtPrevio = DsPrevio.Tables(0)

        ' With no matching rows nothing is assigned and the method still returns ReturnOk. The
        ' return value alone therefore does not tell the caller whether any attachment was loaded.
        If DtPrevio.Rows.Count > 0 Then
            For Each Dr In DtPrevio.Rows
                ' The Analisis column names which of the thirty slots a row fills. Under Option
                ' Compare Text, a stored "analisis7" still matches Case "Analisis7". A value
                ' outside Analisis1 to Analisis30 matches no case, and that row is skipped without
                ' error. If two rows name the same slot, both run and the later one in row order
                ' overwrites the earlier. The query has no ORDER BY, so that order is whatever the
                ' database returns.
                Select Case Sql2Vb(Dr("Analisis"), VariantType.String)
                    ' Example: a row with Analisis "Analisis1" and fname "plano.pdf", and
                    ' ProductoI carrying TipodoctoOrigen "FC", CorrelativoOrigen 120 and
                    ' LineaOrigen 2. This sets Analisis1 to "plano.pdf" and BAnalisis1 to
                    ' "Analisis=Analisis1;Archivo=plano.pdf;Tipo=DP;TipoDoctoO=FC;CorrelativoO=120;LineaO=2".
                    Case "Analisis1" 'archivos
                        ProductoI.Analisis1 = Sql2Vb(Dr("fname"), VariantType.String)
                        ' The origin parts of the descriptor are read from ProductoI's own
                        ' TipodoctoOrigen, CorrelativoOrigen and LineaOrigen properties, not from
                        ' the td, cor and LineaOrigen arguments used in the query. They agree with
                        ' the queried row only when the caller has set ProductoI consistently. The
                        ' Analisis part repeats the column value as stored, with its original
                        ' casing, and Tipo is always the literal DP.
                        ProductoI.BAnalisis1 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    ' Slots 2 through 30 repeat the first case, changing only which property pair
                    ' is written. Any change to the descriptor format has to be made in every case
                    ' to keep the thirty slots consistent.
                    Case "Analisis2" 'archivos
                        ProductoI.Analisis2 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis2 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis3" 'archivos
                        ProductoI.Analisis3 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis3 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis4" 'archivos
                        ProductoI.Analisis4 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis4 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis5" 'archivos
                        ProductoI.Analisis5 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis5 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis6" 'archivos
                        ProductoI.Analisis6 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis6 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis7" 'archivos
                        ProductoI.Analisis7 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis7 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis8" 'archivos
                        ProductoI.Analisis8 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis8 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis9" 'archivos
                        ProductoI.Analisis9 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis9 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis10" 'archivos
                        ProductoI.Analisis10 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis10 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis11" 'archivos
                        ProductoI.Analisis11 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis11 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis12" 'archivos
                        ProductoI.Analisis12 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis12 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen


                    ' Slot numbering continues without gaps, so each value from Analisis1 to
                    ' Analisis30 has exactly one case here.
                    Case "Analisis13" 'archivos
                        ProductoI.Analisis13 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis13 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis14" 'archivos
                        ProductoI.Analisis14 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis14 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis15" 'archivos
                        ProductoI.Analisis15 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis15 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis16" 'archivos
                        ProductoI.Analisis16 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis16 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis17" 'archivos
                        ProductoI.Analisis17 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis17 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen


                    Case "Analisis18" 'archivos
                        ProductoI.Analisis18 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis18 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen


                    Case "Analisis19" 'archivos
                        ProductoI.Analisis19 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis19 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen


                    Case "Analisis20" 'archivos
                        ProductoI.Analisis20 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis20 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis21" 'archivos
                        ProductoI.Analisis21 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis21 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis22" 'archivos
                        ProductoI.Analisis22 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis22 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis23" 'archivos
                        ProductoI.Analisis23 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis23 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis24" 'archivos
                        ProductoI.Analisis24 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis24 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis25" 'archivos
                        ProductoI.Analisis25 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis25 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis26" 'archivos
                        ProductoI.Analisis26 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis26 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis27" 'archivos
                        ProductoI.Analisis27 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis27 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis28" 'archivos
                        ProductoI.Analisis28 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis28 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    Case "Analisis29" 'archivos
                        ProductoI.Analisis29 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis29 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                    ' Analisis30 is the last slot handled. A stored row naming any higher slot
                    ' falls through the Select and leaves ProductoI unchanged.
                    Case "Analisis30" 'archivos
                        ProductoI.Analisis30 = Sql2Vb(Dr("fname"), VariantType.String)
                        ProductoI.BAnalisis30 = "Analisis=" & Sql2Vb(Dr("Analisis"), VariantType.String) & ";Archivo=" & Sql2Vb(Dr("fname"), VariantType.String) & ";Tipo=DP" _
                            & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen _
                            & ";LineaO=" & ProductoI.LineaOrigen

                End Select

            Next
        End If
        ' Reached after every row has been examined, including when the table was empty or no row
        ' named a known slot. Slots with no matching row keep whatever values ProductoI already
        ' held, so stale values from an earlier load are not cleared here.
        Return ReturnOk
    End Function

End Class
