' Fills the header of the document being built from an earlier document. It reads one row set from
' the Documento table, keyed by the current company, a given document type and a correlative. For
' each header field enabled on Curtipodocto, it copies the source value when the current value is
' blank or the document is new, and the source value is not empty. The price list goes back to the
' caller through ListaP instead of onto Documento. Comment and gloss are filled only when blank.
' The result is ReturnErr when no dataset comes back and ReturnOk otherwise.
Option Compare Text
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports ElvavelGeneral.FuncGeneral
Imports System.Security.Cryptography
Imports System.Text
Imports System.Math
Imports elvavelCommonDA.FuncCommonDA
Imports ElvavelGeneral.GlobalVariables



Imports brimeMex.brimeMex


Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Returns a status Char and changes state only on the shared Documento and on ListaP. If no
    ''' row matches the key, nothing is changed and the result is still ReturnOk, so callers cannot
    ''' tell "found" from "not found" by the return value.
    ''' </summary>
    Public Function LoadDocumentoPrevioEncabezado(ByVal tipodocto As String, ByVal numero As String, ByVal correlativo As String, ByRef ListaP As String, ByVal aceptaprecio As Boolean) As Char

        ' Query wrapper from welreLix. Its connection is opened on Documento.ConexionGL inside the
        ' Trans transaction, so the read sees uncommitted work of that transaction.
        Dim VSQL As New welreLix.VSQL
        Dim MyRow As DataRow
        Dim MyDs As DataSet
        Dim MyTable As DataTable
        Dim dr As SqlClient.SqlDataReader

        Dim sSQL As String
        Dim stxSQL As New System.Text.StringBuilder

        ' This empty DataSet is replaced by whatever GetDataSet returns further down, and that
        ' return value can be Nothing.
        MyDs = New DataSet

        'Abre la conexion
        VSQL.Open(Documento.ConexionGL, Trans)
        ' Values are spliced into the SQL text through placeholders rather than bound as
        ' parameters, so the parameter list is cleared and left empty.
        VSQL.ClearParameter()

        ' stxSQL was just created and is empty, so this Remove only resets it. The query reaches
        ' VSQL through this builder, not through sSQL directly.
        stxSQL.Remove(0, stxSQL.Length)

        ' Every column read through MyRow.Item below must appear in this list. DataRow.Item throws
        ' ArgumentException for a column name the result does not contain.
        sSQL = "SELECT tipoctacte, ctacte, idctacte, " & vbCrLf
            sSQL = sSQL & "CentroCosto, ListaPrecio, Comprador, Vendedor, Local, Bodega, Bodega2, Zona, Analisis, TipoCta, " & vbCrLf
            sSQL = sSQL & "Comentario1, Comentario2, Comentario3, Comentario4, " & vbCrLf
            sSQL = sSQL & "Glosa, Direccion, Ciudad, Comuna, EstadoDir, Pais, Contacto, AnalisisE1, AnalisisE2, AnalisisE3, AnalisisE4," & vbCrLf
            sSQL = sSQL & "AnalisisE5, AnalisisE6, AnalisisE7, AnalisisE8, AnalisisE9,AnalisisE10,AnalisisE11,AnalisisE12,AnalisisE13, " & vbCrLf
            sSQL = sSQL & "AnalisisE14,AnalisisE15,AnalisisE16,AnalisisE17,AnalisisE18,AnalisisE19,AnalisisE20, " & vbCrLf
            sSQL = sSQL & "AnalisisE21,AnalisisE22,AnalisisE23, AnalisisE24,AnalisisE25,AnalisisE26,AnalisisE27,AnalisisE28,AnalisisE29,AnalisisE30," & vbCrLf
            ' The leading space separates this line from the trailing comma after AnalisisE30 on
            ' the previous line.
            sSQL = sSQL & " FechaVcto, paridad, moneda " & vbCrLf
            sSQL = sSQL & "FROM Documento " & vbCrLf
            ' Each $Name$ token is replaced below. Empresa and TipoDocto sit inside quotes in the
            ' text, while Correlativo is left unquoted and compared as a bare value.
            sSQL = sSQL & "WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDoctoOrigen$' and Correlativo = $CorrelativoOrigen$ "

            sSQL = Replace(sSQL, "$Empresa$", Vb2Sql(Documento.Empresa, Pon_String))
            sSQL = Replace(sSQL, "$TipoDoctoOrigen$", Vb2Sql(tipodocto, Pon_String))
            ' The correlative goes through Vb2Sql with a different mode than the quoted string
            ' values, matching its unquoted placeholder.
            sSQL = Replace(sSQL, "$CorrelativoOrigen$", Vb2Sql(correlativo, 5))
            stxSQL.Append(sSQL)

            VSQL.tSql = stxSQL.ToString
            ' GetDataSet executes tSql. A Nothing result is the only case treated as an error
            ' below.
            MyDs = VSQL.GetDataSet

            If Not IsNothing(MyDs) Then
                If MyDs.Tables(0).Rows.Count > 0 Then
                    ' Si Encontro el documento previo
                Else
                End If
            Else
                ' Returning here keeps the Tables(0) access below from running on Nothing, which
                ' would throw NullReferenceException.
                Return ReturnErr
            End If

            ' The first table is taken as the result of the single SELECT.
            MyTable = MyDs.Tables(0)

            If MyTable.Rows.Count > 0 Then

                ' Each matching row is applied in order. With BNuevo True, a later row's non-empty
                ' value overwrites an earlier one, so the last non-empty value wins. With BNuevo
                ' False, the first row that fills a blank field makes that field non-blank, so
                ' later rows leave it alone.
                For Each MyRow In MyTable.Rows
                    ' The flag is held True only while the header properties are assigned and is
                    ' set back to False at the end of each row.
                    Documento.swNoValidaEnc = True
                    ' Every copy guard below has this shape. Example: the flag is on, the current
                    ' CentroCosto is "A1" and the source is "B2". If BNuevo is False, "A1" stays;
                    ' if BNuevo is True, it becomes "B2". If the source is empty, nothing is ever
                    ' overwritten. VB And does not short-circuit, so Sql2Vb runs even when the
                    ' flag is off. Under Option Compare Text the comparisons ignore case, and a
                    ' Nothing string equals "".
                    If Curtipodocto.CentroCosto And (Documento.CentroCosto = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("CentroCosto"), Pon_String) <> "" Then
                        Documento.CentroCosto = Sql2Vb(MyRow.Item("CentroCosto"), Pon_String)
                    End If

                    If Curtipodocto.Vendedor And (Documento.Vendedor = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("Vendedor"), Pon_String) <> "" Then
                        Documento.Vendedor = Sql2Vb(MyRow.Item("Vendedor"), Pon_String)
                    End If

                    ' The source column is Local, while the target property and the Curtipodocto
                    ' flag are both CodLocal.
                    If Curtipodocto.CodLocal And (Documento.CodLocal = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("Local"), Pon_String) <> "" Then
                        Documento.CodLocal = Sql2Vb(MyRow.Item("Local"), Pon_String)

                    End If

                    If Curtipodocto.Zona And (Documento.Zona = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("Zona"), Pon_String) <> "" Then
                        Documento.Zona = Sql2Vb(MyRow.Item("Zona"), Pon_String)
                    End If

                    ' Same copy rule as the fields above, applied to the account type.
                    If Curtipodocto.TipoCta And (Documento.TipoCta = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("TipoCta"), Pon_String) <> "" Then
                        Documento.TipoCta = Sql2Vb(MyRow.Item("TipoCta"), Pon_String)
                    End If

                    ' No Curtipodocto flag and no blank check apply here, so any non-empty source
                    ' value replaces what the caller passed. An empty source leaves ListaP as
                    ' passed in.
                    If Sql2Vb(MyRow.Item("ListaPrecio"), Pon_String) <> "" Then
                        ListaP = Sql2Vb(MyRow.Item("ListaPrecio"), Pon_String)
                    End If


                    ' Trim makes a whitespace-only comment count as blank. BNuevo does not force
                    ' an overwrite here. The four parts are joined with no separator, so "Entrega"
                    ' & "" & "urgente" & "" gives "Entregaurgente".
                    If Trim(Documento.Comentario) = "" Then
                        Documento.Comentario = Sql2Vb(MyRow.Item("Comentario1"), Pon_String) & Sql2Vb(MyRow.Item("Comentario2"), Pon_String) & Sql2Vb(MyRow.Item("Comentario3"), Pon_String) & Sql2Vb(MyRow.Item("Comentario4"), Pon_String)
                    End If

                    ' The gloss is copied whenever the current one is blank, even if the source
                    ' gloss is itself empty. A later row can then still fill it.
                    If Trim(Documento.Glosa) = "" Then
                        Documento.Glosa = Sql2Vb(MyRow.Item("Glosa"), Pon_String)
                    End If

                    ' The general analysis field follows the same flag, blank-or-new, and
                    ' non-empty rule.
                    If Curtipodocto.Analisis And (Documento.Analisis = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("Analisis"), Pon_String) <> "" Then
                        Documento.Analisis = Sql2Vb(MyRow.Item("Analisis"), Pon_String)
                    End If

                    ' Analisis1 to Analisis30 map one to one to the columns AnalisisE1 to
                    ' AnalisisE30. Adding one more such field needs a flag check here, an
                    ' assignment, and a column in the SELECT list above.
                    If Curtipodocto.Analisis1 And (Documento.Analisis1 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE1"), Pon_String) <> "" Then
                        Documento.Analisis1 = Sql2Vb(MyRow.Item("AnalisisE1"), Pon_String)
                    End If

                    If Curtipodocto.Analisis2 And (Documento.Analisis2 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE2"), Pon_String) <> "" Then
                        Documento.Analisis2 = Sql2Vb(MyRow.Item("AnalisisE2"), Pon_String)
                    End If
                    If Curtipodocto.Analisis3 And (Documento.Analisis3 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE3"), Pon_String) <> "" Then
                        Documento.Analisis3 = Sql2Vb(MyRow.Item("AnalisisE3"), Pon_String)
                    End If
                    If Curtipodocto.Analisis4 And (Documento.Analisis4 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE4"), Pon_String) <> "" Then
                        Documento.Analisis4 = Sql2Vb(MyRow.Item("AnalisisE4"), Pon_String)
                    End If
                    If Curtipodocto.Analisis5 And (Documento.Analisis5 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE5"), Pon_String) <> "" Then
                        Documento.Analisis5 = Sql2Vb(MyRow.Item("AnalisisE5"), Pon_String)
                    End If
                    If Curtipodocto.Analisis6 And (Documento.Analisis6 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE6"), Pon_String) <> "" Then
                        Documento.Analisis6 = Sql2Vb(MyRow.Item("AnalisisE6"), Pon_String)
                    End If
                    If Curtipodocto.Analisis7 And (Documento.Analisis7 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE7"), Pon_String) <> "" Then
                        Documento.Analisis7 = Sql2Vb(MyRow.Item("AnalisisE7"), Pon_String)
                    End If
                    If Curtipodocto.Analisis8 And (Documento.Analisis8 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE8"), Pon_String) <> "" Then
                        Documento.Analisis8 = Sql2Vb(MyRow.Item("AnalisisE8"), Pon_String)
                    End If
                    If Curtipodocto.Analisis9 And (Documento.Analisis9 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE9"), Pon_String) <> "" Then
                        Documento.Analisis9 = Sql2Vb(MyRow.Item("AnalisisE9"), Pon_String)
                    End If
                    If Curtipodocto.Analisis10 And (Documento.Analisis10 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE10"), Pon_String) <> "" Then
                        Documento.Analisis10 = Sql2Vb(MyRow.Item("AnalisisE10"), Pon_String)
                    End If
                    If Curtipodocto.Analisis11 And (Documento.Analisis11 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE11"), Pon_String) <> "" Then
                        Documento.Analisis11 = Sql2Vb(MyRow.Item("AnalisisE11"), Pon_String)
                    End If
                    If Curtipodocto.Analisis12 And (Documento.Analisis12 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE12"), Pon_String) <> "" Then
                        Documento.Analisis12 = Sql2Vb(MyRow.Item("AnalisisE12"), Pon_String)
                    End If
                    If Curtipodocto.Analisis13 And (Documento.Analisis13 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE13"), Pon_String) <> "" Then
                        Documento.Analisis13 = Sql2Vb(MyRow.Item("AnalisisE13"), Pon_String)
                    End If
                    If Curtipodocto.Analisis14 And (Documento.Analisis14 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE14"), Pon_String) <> "" Then
                        Documento.Analisis14 = Sql2Vb(MyRow.Item("AnalisisE14"), Pon_String)
                    End If
                    If Curtipodocto.Analisis15 And (Documento.Analisis15 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE15"), Pon_String) <> "" Then
                        Documento.Analisis15 = Sql2Vb(MyRow.Item("AnalisisE15"), Pon_String)
                    End If
                    If Curtipodocto.Analisis16 And (Documento.Analisis16 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE16"), Pon_String) <> "" Then
                        Documento.Analisis16 = Sql2Vb(MyRow.Item("AnalisisE16"), Pon_String)
                    End If
                    If Curtipodocto.Analisis17 And (Documento.Analisis17 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE17"), Pon_String) <> "" Then
                        Documento.Analisis17 = Sql2Vb(MyRow.Item("AnalisisE17"), Pon_String)
                    End If
                    If Curtipodocto.Analisis18 And (Documento.Analisis18 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE18"), Pon_String) <> "" Then
                        Documento.Analisis18 = Sql2Vb(MyRow.Item("AnalisisE18"), Pon_String)
                    End If
                    If Curtipodocto.Analisis19 And (Documento.Analisis19 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE19"), Pon_String) <> "" Then
                        Documento.Analisis19 = Sql2Vb(MyRow.Item("AnalisisE19"), Pon_String)
                    End If
                    If Curtipodocto.Analisis20 And (Documento.Analisis20 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE20"), Pon_String) <> "" Then
                        Documento.Analisis20 = Sql2Vb(MyRow.Item("AnalisisE20"), Pon_String)
                    End If
                    If Curtipodocto.Analisis21 And (Documento.Analisis21 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE21"), Pon_String) <> "" Then
                        Documento.Analisis21 = Sql2Vb(MyRow.Item("AnalisisE21"), Pon_String)
                    End If
                    If Curtipodocto.Analisis22 And (Documento.Analisis22 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE22"), Pon_String) <> "" Then
                        Documento.Analisis22 = Sql2Vb(MyRow.Item("AnalisisE22"), Pon_String)
                    End If
                    If Curtipodocto.Analisis23 And (Documento.Analisis23 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE23"), Pon_String) <> "" Then
                        Documento.Analisis23 = Sql2Vb(MyRow.Item("AnalisisE23"), Pon_String)
                    End If
                    If Curtipodocto.Analisis24 And (Documento.Analisis24 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE24"), Pon_String) <> "" Then
                        Documento.Analisis24 = Sql2Vb(MyRow.Item("AnalisisE24"), Pon_String)
                    End If
                    If Curtipodocto.Analisis25 And (Documento.Analisis25 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE25"), Pon_String) <> "" Then
                        Documento.Analisis25 = Sql2Vb(MyRow.Item("AnalisisE25"), Pon_String)
                    End If
                    If Curtipodocto.Analisis26 And (Documento.Analisis26 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE26"), Pon_String) <> "" Then
                        Documento.Analisis26 = Sql2Vb(MyRow.Item("AnalisisE26"), Pon_String)
                    End If
                    If Curtipodocto.Analisis27 And (Documento.Analisis27 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE27"), Pon_String) <> "" Then
                        Documento.Analisis27 = Sql2Vb(MyRow.Item("AnalisisE27"), Pon_String)
                    End If
                    If Curtipodocto.Analisis28 And (Documento.Analisis28 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE28"), Pon_String) <> "" Then
                        Documento.Analisis28 = Sql2Vb(MyRow.Item("AnalisisE28"), Pon_String)
                    End If
                    If Curtipodocto.Analisis29 And (Documento.Analisis29 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE29"), Pon_String) <> "" Then
                        Documento.Analisis29 = Sql2Vb(MyRow.Item("AnalisisE29"), Pon_String)
                    End If
                    If Curtipodocto.Analisis30 And (Documento.Analisis30 = "" Or Documento.BNuevo) And Sql2Vb(MyRow.Item("AnalisisE30"), Pon_String) <> "" Then
                        Documento.Analisis30 = Sql2Vb(MyRow.Item("AnalisisE30"), Pon_String)
                    End If

                    ' Reset after each row, so Documento is back to its normal state once the loop
                    ' finishes.
                    Documento.swNoValidaEnc = False
                Next
            End If

        ' Reached whether zero, one or several rows were applied.
        Return ReturnOk

    End Function

End Class
