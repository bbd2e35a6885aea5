' Updates one document header, keyed by company plus VecKey(1) and VecKey(2), through two UPDATE
' statements on the same connection and transaction. The first marks it no longer current once its
' detail lines are fully assigned. The second recomputes its assigned percentage from those lines.
' The function returns False at the first statement that yields no reader, with MsgErr as
' ExecuteSql left it.
Option Compare Text

Imports brimeMex.brimeMex
Imports welreLix
Imports System.Data.SqlClient

Partial Public Class elvavelPOSDA_Documentos

    Public Function SavePreviosEncabezado(ByRef MsgErr As String, ByVal VecKey As Object) As Boolean

        Dim VSQL1 As New VSQL
        Dim Reader1 As SqlDataReader
        Dim Sql As String
        Dim MSql As New System.Text.StringBuilder

        ' Both statements run on Documento.ConexionGL inside Trans.
        Call VSQL1.Open(Documento.ConexionGL, Trans)

        VSQL1.ClearParameter()
        MSql.Remove(0, MSql.Length)

        ' Vigencia becomes 'N' only if it is not 'A' and no detail line with Secuencia >= 0 still
        ' has Cantidad above CantidadAsignada.
        Sql = "UPDATE $DOCUMENTO$ " & _
              "SET Vigencia = 'N' " & _
              "WHERE Vigencia<>'A' and Empresa='$Empresa$' and TipoDocto='$TipoDocto$' and Correlativo=$CORRELATIVO$ " & _
              "and not exists (select 1 from $DOCUMENTOD$ d  where $DOCUMENTO$.empresa = d.empresa " & _
              "and $DOCUMENTO$.tipodocto = d.tipodocto  and $DOCUMENTO$.correlativo = d.Correlativo and d.Cantidad > d.CantidadAsignada  and d.Secuencia >= 0 )"

        ' Option Compare Text makes Replace case-insensitive, so "$Correlativo$" also fills
        ' "$CORRELATIVO$". Table names depend on Documento.EsSap.
        Sql = Replace(Sql, "$DOCUMENTO$", FuncGeneral.Documento(Documento.EsSap))
        Sql = Replace(Sql, "$DOCUMENTOD$", FuncGeneral.DocumentoD(Documento.EsSap))
        Sql = Replace(Sql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        Sql = Replace(Sql, "$TipoDocto$", FuncGeneral.Vb2Sql(VecKey(1), 8))
        Sql = Replace(Sql, "$Correlativo$", FuncGeneral.Vb2Sql(VecKey(2), 5))
        Sql = Replace(Sql, "$FechaModif$", FuncGeneral.Vb2Sql(ParamGeneral.FechaSql, 8))

        MSql.Append(Sql)
        VSQL1.tSql = MSql.ToString

        ' A Nothing reader means failure, and the second update is skipped.
        Reader1 = VSQL1.ExecuteSql(MsgErr)
        If IsNothing(Reader1) Then
            Return (False)
        Else
            Reader1.Close()
        End If


        MSql.Remove(0, MSql.Length)
        ' This is the Neto-weighted share, rounded to one decimal. For example, lines with Neto
        ' 100 and 300 assigned at 0.5 and 1 give (50+300)/400*100 = 87.5. It falls to 0 when no
        ' line qualifies or the header Neto is 0.
        Sql = "UPDATE $DOCUMENTO$ " & _
        "SET PorcentajeAsignado=coalesce((SELECT COALESCE(round(Sum(d.cantidadAsignada/d.Cantidad*d.Neto)/Sum(d.Neto)*100,1), 0) " & _
        " FROM $DOCUMENTOD$ d " & _
        " WHERE $DOCUMENTO$.Empresa=d.Empresa And $DOCUMENTO$.TipoDocto=d.TipoDocto " & _
        " and $DOCUMENTO$.Correlativo=d.Correlativo and d.Cantidad<>0 and $DOCUMENTO$.Neto<>0 " & _
        " and d.Secuencia >= 0 " & _
        "),0)" & _
        "WHERE Empresa='$Empresa$' and TipoDocto='$TipoDocto$' and Correlativo=$CORRELATIVO$"

        Sql = Replace(Sql, "$DOCUMENTO$", FuncGeneral.Documento(Documento.EsSap))
        Sql = Replace(Sql, "$DOCUMENTOD$", FuncGeneral.DocumentoD(Documento.EsSap))
        Sql = Replace(Sql, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        Sql = Replace(Sql, "$TipoDocto$", FuncGeneral.Vb2Sql(VecKey(1), 8))
        Sql = Replace(Sql, "$Correlativo$", FuncGeneral.Vb2Sql(VecKey(2), 5))
        Sql = Replace(Sql, "$FechaModif$", FuncGeneral.Vb2Sql(ParamGeneral.FechaSql, 8))

        MSql.Append(Sql)
        VSQL1.tSql = MSql.ToString
        Reader1 = VSQL1.ExecuteSql(MsgErr)

        If IsNothing(Reader1) Then
            Return (False)
        Else
            Reader1.Close()
        End If


        Return (True)
    End Function

End Class
