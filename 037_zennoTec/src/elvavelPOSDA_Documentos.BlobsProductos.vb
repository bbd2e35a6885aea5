' Looks up the attachment records saved for one product line of a document and copies them onto
' that line's object. It builds a query against blob_documentosD from the company in the shared
' Documento and the caller's document type, number, product and line. It runs the query on
' Documento.ConexionGL inside the shared Trans. Each returned row fills one of thirty numbered
' slot pairs on the line object, chosen by the row's Analisis column. Option Compare Text applies
' to the whole file, so the Replace calls and the Select Case below compare text without regard to
' case.
Option Compare Text

Imports System.Data.SqlClient
Imports brimeMex.brimeMex
Imports welreLix
Imports System.Text

Partial Public Class elvavelPOSDA_Documentos
#Region "Manejo de Archivos "
    ''' <summary>
    ''' Fills ProductoI in place and returns ReturnErr or ReturnOk rather than raising an error. td,
    ''' cor, Producto and LineaOrigen are only used to filter the query. The descriptor strings
    ''' built below take the origin document type, number and line from ProductoI's own properties,
    ''' not from these arguments. Slots that match no row keep whatever values ProductoI already
    ''' had.
    ''' </summary>
    Public Function LoadBlobsProductos(ByRef ProductoI As brimeMex.brimeMex.IDocumentoD, ByVal td As String, ByVal cor As Long, ByVal Producto As String, ByVal LineaOrigen As Double) As Char
        Dim pRow As DataRow
        Dim dtsI As DataSet
        Dim dtI As DataTable
        ' The VSQL helper carries both the connection state and the SQL text, so Open must come
        ' before tSql is set and before GetDataSet runs.
        Dim Objsql As New VSQL
        Dim dtrConsulta As SqlDataReader
        Dim Tsql As String
        Dim nt As StringBuilder = New StringBuilder
        dtsI = New DataSet

        ' Recuperamos el campo Blob
        Objsql.Open(Documento.ConexionGL, Trans)
        ' Any earlier parameters are cleared because every filter value is placed into the SQL
        ' text itself instead of being bound as a parameter.
        Objsql.ClearParameter()
        nt.Remove(0, nt.Length)
        ' The $Name$ tokens are placeholders that the Replace calls below swap for literals. The
        ' quotes around the string tokens are already written into the template, so string values
        ' go inside them and numeric values go in bare.
        Tsql = "Select * from blob_documentosD where empresa = '$Empresa$' " & _
        "and tipodocto ='$Tipodocto$' and correlativo = $Correlativo$ and producto ='$Producto$' and linea = $Linea$ "
        Tsql = Replace(Tsql, "$Empresa$", Vb2Sql(Documento.Empresa, TDD_String))
        ' The search text "$TipoDocto$" differs in case from the template's "$Tipodocto$". It
        ' still matches because Option Compare Text makes Replace compare without case. Changing
        ' the file to Option Compare Binary would leave the token in the SQL.
        Tsql = Replace(Tsql, "$TipoDocto$", Vb2Sql(td, TDD_String))
        Tsql = Replace(Tsql, "$Correlativo$", Vb2Sql(cor, TDD_Long))
        ' This matches the template's "$Producto$" only under the file's text comparison, in the
        ' same way as the document type token above.
        Tsql = Replace(Tsql, "$PRODUCTO$", Vb2Sql(Producto, TDD_String))
        ' The line number is a Double and is formatted as a TDD_Double literal, so the stored
        ' linea value must compare equal to it. For example, 3 must match 3 and not 3.0001.
        Tsql = Replace(Tsql, "$Linea$", Vb2Sql(LineaOrigen, TDD_Double))

        ' The builder is filled from Tsql only after all the substitutions, so tSql receives the
        ' final statement.
        nt.Append(Tsql)

        Objsql.tSql = nt.ToString
        ' GetDataSet is trusted to return Nothing on failure. That is the only failure path this
        ' method checks.
        dtsI = Objsql.GetDataSet
        ' The empty Then branch means the method carries on when a DataSet is returned. A missing
        ' DataSet takes the Else branch.
        If Not IsNothing(dtsI) Then
        Else
            ' When the method returns here, ProductoI has not been touched, so the caller must
            ' check for ReturnErr.
            Return ReturnErr
        End If
        ' The query is a single SELECT, so its result set is the first table of the DataSet.
        dtI = dtsI.Tables(0)
        ' With no matching rows, the loop is skipped and the method still returns ReturnOk.
        ' Finding no attachments is therefore not treated as an error.
        If dtI.Rows.Count > 0 Then
            ' Rows are applied in the order the query returns them. If two rows carry the same
            ' Analisis value, the later row overwrites the earlier one in the same slot.
            For Each pRow In dtI.Rows
                ' The Analisis column decides which numbered slot the row fills, from "Analisis1"
                ' to "Analisis30". Select Case compares the whole string, so "Analisis1" does not
                ' catch "Analisis10". Under Option Compare Text, "ANALISIS1" would still land in
                ' slot 1. Any other value matches no Case and the row is ignored.
                Select Case Sql2Vb(pRow("Analisis"), TDD_String)
                    Case "Analisis1"
                        ' The plain slot receives only the stored file name from the fname column.
                        ProductoI.Analisis1 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis1 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis2"
                        ' Slots 2 to 30 repeat the slot 1 pattern exactly. Only the target
                        ' property pair changes, so a change to the descriptor format has to be
                        ' made in all thirty branches.
                        ProductoI.Analisis2 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis2 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis3"
                        ProductoI.Analisis3 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis3 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis4"
                        ProductoI.Analisis4 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis4 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis5"
                        ProductoI.Analisis5 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis5 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis6"
                        ProductoI.Analisis6 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis6 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis7"
                        ProductoI.Analisis7 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis7 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis8"
                        ProductoI.Analisis8 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis8 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis9"
                        ProductoI.Analisis9 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis9 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis10"
                        ' Slot 10 needs its own exact "Analisis10" case. It is reached only for
                        ' that full value, never through the "Analisis1" branch above.
                        ProductoI.Analisis10 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis10 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis11"
                        ProductoI.Analisis11 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis11 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis12"
                        ProductoI.Analisis12 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis12 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis13"
                        ProductoI.Analisis13 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis13 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis14"
                        ProductoI.Analisis14 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis14 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis15"
                        ProductoI.Analisis15 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis15 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis16"
                        ProductoI.Analisis16 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis16 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis17"
                        ProductoI.Analisis17 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis17 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis18"
                        ProductoI.Analisis18 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis18 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis19"
                        ProductoI.Analisis19 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis19 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis20"
                        ProductoI.Analisis20 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis20 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis21"
                        ProductoI.Analisis21 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis21 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis22"
                        ProductoI.Analisis22 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis22 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis23"
                        ProductoI.Analisis23 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis23 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis24"
                        ProductoI.Analisis24 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis24 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis25"
                        ProductoI.Analisis25 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis25 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis26"
                        ProductoI.Analisis26 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis26 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis27"
                        ProductoI.Analisis27 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis27 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis28"
                        ProductoI.Analisis28 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis28 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis29"
                        ProductoI.Analisis29 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis29 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                    Case "Analisis30"
                        ' Slot 30 is the highest one handled. A row labelled "Analisis31" or above
                        ' falls through the Select without any effect.
                        ProductoI.Analisis30 = Sql2Vb(pRow("fname"), TDD_String)
                        ProductoI.BAnalisis30 = "Analisis=" & Sql2Vb(pRow("Analisis"), TDD_String) & ";" & "Archivo=" & Sql2Vb(pRow("fname"), TDD_String) & ";Tipo=DP" & ";TipoDoctoO=" & ProductoI.TipodoctoOrigen & ";CorrelativoO=" & ProductoI.CorrelativoOrigen & ";LineaO=" & ProductoI.LineaOrigen
                End Select

            Next
        End If

        ' ReturnOk is returned whether or not any rows matched a slot, so the caller cannot tell
        ' from the result whether attachments were found.
        Return ReturnOk
    End Function
#End Region
End Class
