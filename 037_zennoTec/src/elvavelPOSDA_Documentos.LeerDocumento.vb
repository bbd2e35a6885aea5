' Loads one stored document, together with its document type's emission flag, into the shared
' Documento object. The lookup key comes from Documento itself, and the selected row is copied
' back into it field by field. The two validation flags on Documento are raised before the copy
' and lowered at the end, and the Moneda assignment alone runs with swValidaDocto off. The caller
' learns only whether the query ran, through the ReturnOk or ReturnErr code.
Option Compare Text

Imports System.Data.SqlClient
Imports brimeMex.brimeMex
Imports welreLix
Imports elvavelCommonDataAccess

Partial Public Class elvavelPOSDA_Documentos

#Region "Declaraciones"
#End Region


    ''' <summary>
    ''' Returns ReturnErr only when the dataset comes back as Nothing. When the key matches no row,
    ''' it returns ReturnOk and leaves Documento untouched, so callers cannot tell "not found" from
    ''' "loaded" by the return value alone.
    ''' </summary>
    Public Function LoadDocumento2() As Char
        Dim vSql As New VSQL
        Dim Str As String
        Dim sqlStr As New System.Text.StringBuilder
        Dim R As System.Data.SqlClient.SqlDataReader
        Dim DS As New DataSet
        Dim DT As DataTable
        Dim Row As DataRow

        ' The connection comes from Documento.ConexionGL and is opened with the class-level Trans
        ' value.
        vSql.Open(Documento.ConexionGL, Trans)
        ' The query carries no parameters; the key values are spliced into the SQL text below
        ' instead.
        vSql.ClearParameter()

        sqlStr.Remove(0, sqlStr.Length)

        ' The join on empresa and tipodocto brings in t.emision from the document type table.
        ' SysStamp is FechaModif rendered with SQL Server style 121 (yyyy-mm-dd hh:mi:ss.mmm),
        ' which keeps milliseconds as text.
        Str = "SELECT d.* , convert(varchar(30), d.FechaModif, 121) SysStamp, t.emision " & _
            " FROM Documento d, tipodocumento t " & _
            "WHERE   d.empresa = t.empresa and d.tipodocto=t.tipodocto and  d.Empresa = '$Empresa$' and d.TipoDocto = '$TipoDocto$' and d.CtaCte = '$CtaCte$' and d.Numero = '$Numero$' "

        ' Precondition: Documento.Empresa, TipoDocto, ctacte and Numero must already hold the key
        ' of the wanted document. Each placeholder is swapped for the FuncGeneral.Vb2Sql form of
        ' the matching property.
        Str = Replace(Str, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        Str = Replace(Str, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
        Str = Replace(Str, "$CtaCte$", FuncGeneral.Vb2Sql(Documento.ctacte, 8))
        Str = Replace(Str, "$Numero$", FuncGeneral.Vb2Sql(Documento.Numero, 8))

        sqlStr.Append(Str)

        vSql.tSql = sqlStr.ToString()

        ' A Nothing dataset ends the call with ReturnErr. An empty first table takes neither
        ' branch and falls through to the row loop below.
        DS = vSql.GetDataSet
        If Not IsNothing(DS) Then
            If DS.Tables(0).Rows.Count > 0 Then
            Else
            End If
        Else
            Return ReturnErr
        End If


        ' Only the first table of the dataset is read.
        DT = DS.Tables(0)

        If DT.Rows.Count > 0 Then  'existe el documento
            ' If several rows match, every one is copied in turn and the last row's values are the
            ' ones left in Documento.
            For Each Row In DT.Rows
                ' swNoValidaEnc stays True for the whole copy and is cleared as the final step of
                ' each row.
                Documento.swNoValidaEnc = True
                ' Every column goes through FuncGeneral.Sql2Vb with a target type and is then cast
                ' with CStr, CLng, CDbl, CDate or CBool to the property's type. Cliente is read
                ' again further down from the same column.
                Documento.Cliente = CStr(FuncGeneral.Sql2Vb(Row("cliente"), FuncGeneral.TypeToUse.schar))
                Documento.ctacte = CStr(FuncGeneral.Sql2Vb(Row("CtaCte"), FuncGeneral.TypeToUse.schar))
                Documento.Numero = CStr(FuncGeneral.Sql2Vb(Row("Numero"), FuncGeneral.TypeToUse.schar))
                ' Correlativo is read as a decimal and narrowed to Long by CLng, which rounds any
                ' fractional part.
                Documento.Correlativo = CLng(FuncGeneral.Sql2Vb(Row("Correlativo"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.Fecha = CDate(FuncGeneral.Sql2Vb(Row("Fecha"), FuncGeneral.TypeToUse.sDate))
                Documento.IdCtacte = CStr(FuncGeneral.Sql2Vb(Row("IdCtaCte"), FuncGeneral.TypeToUse.schar))
                Documento.Cliente = CStr(FuncGeneral.Sql2Vb(Row("Cliente"), FuncGeneral.TypeToUse.schar))
                Documento.Bodega = CStr(FuncGeneral.Sql2Vb(Row("Bodega"), FuncGeneral.TypeToUse.schar))
                ' Column and property names differ here: the Local column feeds CodLocal.
                Documento.CodLocal = CStr(FuncGeneral.Sql2Vb(Row("Local"), FuncGeneral.TypeToUse.schar))
                Documento.Vendedor = CStr(FuncGeneral.Sql2Vb(Row("Vendedor"), FuncGeneral.TypeToUse.schar))
                Documento.CentroCosto = CStr(FuncGeneral.Sql2Vb(Row("CentroCosto"), FuncGeneral.TypeToUse.schar))
                Documento.FechaVcto = CDate(FuncGeneral.Sql2Vb(Row("FechaVcto"), FuncGeneral.TypeToUse.sDate))
                ' swValidaDocto is True from here through the totals, False only while Moneda is
                ' assigned, and False again after the last field.
                Documento.swValidaDocto = True
                Documento.ListaPrecio = CStr(FuncGeneral.Sql2Vb(Row("ListaPrecio"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis = CStr(FuncGeneral.Sql2Vb(Row("Analisis"), FuncGeneral.TypeToUse.schar))
                ' Analisis1 through Analisis30 come from the columns AnalisisE1 through
                ' AnalisisE30, not from the Analisis column read just above.
                Documento.Analisis1 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE1"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis2 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE2"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis3 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE3"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis4 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE4"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis5 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE5"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis6 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE6"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis7 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE7"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis8 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE8"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis9 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE9"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis10 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE10"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis11 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE11"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis12 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE12"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis13 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE13"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis14 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE14"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis15 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE15"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis16 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE16"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis17 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE17"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis18 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE18"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis19 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE19"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis20 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE20"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis21 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE21"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis22 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE22"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis23 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE23"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis24 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE24"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis25 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE25"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis26 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE26"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis27 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE27"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis28 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE28"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis29 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE29"), FuncGeneral.TypeToUse.schar))
                Documento.Analisis30 = CStr(FuncGeneral.Sql2Vb(Row("AnalisisE30"), FuncGeneral.TypeToUse.schar))

                Documento.Zona = CStr(FuncGeneral.Sql2Vb(Row("Zona"), FuncGeneral.TypeToUse.schar))
                ' The Caja column feeds CajaOrigen.
                Documento.CajaOrigen = CStr(FuncGeneral.Sql2Vb(Row("Caja"), FuncGeneral.TypeToUse.schar))
                Documento.TipoCta = CStr(FuncGeneral.Sql2Vb(Row("TipoCta"), FuncGeneral.TypeToUse.schar))
                ' Moneda is the one field assigned while swValidaDocto is False. The flag is set
                ' back to True right after, before Paridad and the amounts are copied.
                Documento.swValidaDocto = False
                Documento.Moneda = CStr(FuncGeneral.Sql2Vb(Row("Moneda"), FuncGeneral.TypeToUse.schar))
                Documento.swValidaDocto = True
                Documento.Paridad = CDbl(FuncGeneral.Sql2Vb(Row("Paridad"), FuncGeneral.TypeToUse.Sdecimal))
                ' Amounts and the reference correlative are read as decimals and stored as Double
                ' through CDbl.
                Documento.RefTipoDocto = CStr(FuncGeneral.Sql2Vb(Row("RefTipoDocto"), FuncGeneral.TypeToUse.schar))
                Documento.RefCorrelativo = CDbl(FuncGeneral.Sql2Vb(Row("RefCorrelativo"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.Neto = CDbl(FuncGeneral.Sql2Vb(Row("Neto"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.Subtotal = CDbl(FuncGeneral.Sql2Vb(Row("SubTotal"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.total = CDbl(FuncGeneral.Sql2Vb(Row("Total"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.NetoIngreso = CDbl(FuncGeneral.Sql2Vb(Row("NetoIngreso"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.SubtotalIngreso = CDbl(FuncGeneral.Sql2Vb(Row("SubTotalIngreso"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.totalIngreso = CDbl(FuncGeneral.Sql2Vb(Row("TotalIngreso"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.centraliza = CStr(FuncGeneral.Sql2Vb(Row("Centraliza"), FuncGeneral.TypeToUse.schar))
                Documento.Valoriza = CStr(FuncGeneral.Sql2Vb(Row("Valoriza"), FuncGeneral.TypeToUse.schar))
                Documento.Costeo = CStr(FuncGeneral.Sql2Vb(Row("Costeo"), FuncGeneral.TypeToUse.schar))
                Documento.Aprobacion = CStr(FuncGeneral.Sql2Vb(Row("Aprobacion"), FuncGeneral.TypeToUse.schar))
                Documento.TipoComprobante = CStr(FuncGeneral.Sql2Vb(Row("TipoComprobante"), FuncGeneral.TypeToUse.schar))
                Documento.NroComprobante = CDbl(FuncGeneral.Sql2Vb(Row("NroComprobante"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.FechaComprobante = CDate(FuncGeneral.Sql2Vb(Row("FechaComprobante"), FuncGeneral.TypeToUse.sDate))
                ' PeriodoLibro and the two factor fields are read as integers and widened to Long.
                Documento.PeriodoLibro = CLng(FuncGeneral.Sql2Vb(Row("PeriodoLibro"), FuncGeneral.TypeToUse.Sinteger))
                Documento.FactorMonto = CLng(FuncGeneral.Sql2Vb(Row("FactorMonto"), FuncGeneral.TypeToUse.Sinteger))
                Documento.FactorMontoProyectado = CLng(FuncGeneral.Sql2Vb(Row("FactorMontoProyectado"), FuncGeneral.TypeToUse.Sinteger))
                Documento.TipoCtaCte = CStr(FuncGeneral.Sql2Vb(Row("TipoCtaCte"), FuncGeneral.TypeToUse.schar))
                Documento.Glosa = CStr(FuncGeneral.Sql2Vb(Row("Glosa"), FuncGeneral.TypeToUse.schar))
                ' Comentario is the four columns Comentario1 to Comentario4 joined in that order
                ' with nothing between them.
                Documento.Comentario = CStr(FuncGeneral.Sql2Vb(Row("Comentario1"), FuncGeneral.TypeToUse.schar) & FuncGeneral.Sql2Vb(Row("Comentario2"), FuncGeneral.TypeToUse.schar) & FuncGeneral.Sql2Vb(Row("Comentario3"), FuncGeneral.TypeToUse.schar) & FuncGeneral.Sql2Vb(Row("Comentario4"), FuncGeneral.TypeToUse.schar))
                Documento.Estado = CStr(FuncGeneral.Sql2Vb(Row("Estado"), FuncGeneral.TypeToUse.schar))
                Documento.FechaEstado = CDate(FuncGeneral.Sql2Vb(Row("FechaEstado"), FuncGeneral.TypeToUse.sDate))
                Documento.Vigencia = CStr(FuncGeneral.Sql2Vb(Row("Vigencia"), FuncGeneral.TypeToUse.schar))
                ' Emitido comes from the document row. Emision matches the emision column that the
                ' join takes from tipodocumento.
                Documento.Emitido = CBool(FuncGeneral.Sql2Vb(Row("Emitido"), FuncGeneral.TypeToUse.sboolean))
                Documento.Emision = CBool(FuncGeneral.Sql2Vb(Row("Emision"), FuncGeneral.TypeToUse.sboolean))
                Documento.PorcentajeAsignado = CDbl(FuncGeneral.Sql2Vb(Row("PorcentajeAsignado"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.Adjuntos = CBool(FuncGeneral.Sql2Vb(Row("Adjuntos"), FuncGeneral.TypeToUse.sboolean))
                Documento.Direccion = CStr(FuncGeneral.Sql2Vb(Row("Direccion"), FuncGeneral.TypeToUse.schar))
                Documento.Ciudad = CStr(FuncGeneral.Sql2Vb(Row("Ciudad"), FuncGeneral.TypeToUse.schar))
                Documento.comuna = CStr(FuncGeneral.Sql2Vb(Row("Comuna"), FuncGeneral.TypeToUse.schar))
                Documento.EstadoDir = CStr(FuncGeneral.Sql2Vb(Row("EstadoDir"), FuncGeneral.TypeToUse.schar))
                Documento.pais = CStr(FuncGeneral.Sql2Vb(Row("Pais"), FuncGeneral.TypeToUse.schar))
                Documento.Contacto = CStr(FuncGeneral.Sql2Vb(Row("Contacto"), FuncGeneral.TypeToUse.schar))
                ' FechaModif is kept as a Date here, while SysStamp below keeps the same instant
                ' as style-121 text with milliseconds.
                Documento.FechaModif = CDate(FuncGeneral.Sql2Vb(Row("FechaModif"), FuncGeneral.TypeToUse.sDate))
                Documento.FechaUModif = CDate(FuncGeneral.Sql2Vb(Row("FechaUModif"), FuncGeneral.TypeToUse.sDate))
                Documento.UsuarioModif = CStr(FuncGeneral.Sql2Vb(Row("UsuarioModif"), FuncGeneral.TypeToUse.schar))
                ' SysStamp keeps the full-precision text form of FechaModif from the query.
                Documento.SysStamp = CStr(FuncGeneral.Sql2Vb(Row("SysStamp"), FuncGeneral.TypeToUse.schar))
                ' The Pago column feeds PagoDocto.
                Documento.PagoDocto = CDbl(FuncGeneral.Sql2Vb(Row("Pago"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.Donacion = CDbl(FuncGeneral.Sql2Vb(Row("Donacion"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.DrCondPago = CDbl(FuncGeneral.Sql2Vb(Row("drcondpago"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.PorcDr1 = CDbl(FuncGeneral.Sql2Vb(Row("PorcDr1"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.PorcDr2 = CDbl(FuncGeneral.Sql2Vb(Row("PorcDr2"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.PorcDr3 = CDbl(FuncGeneral.Sql2Vb(Row("PorcDr3"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.PorcDr4 = CDbl(FuncGeneral.Sql2Vb(Row("PorcDr4"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.ParidadAdic = CDbl(FuncGeneral.Sql2Vb(Row("Paridadadic"), FuncGeneral.TypeToUse.Sdecimal))
                ' A stored paridadbimoneda of 0 does not overwrite the current value. For example,
                ' if Documento already holds 950 and the row has 0, it stays 950; if the row has
                ' 980, it becomes 980. IIf evaluates both branches, so the column is converted
                ' twice either way.
                Documento.ParidadBimoneda = CDbl(IIf(FuncGeneral.Sql2Vb(Row("paridadbimoneda"), FuncGeneral.TypeToUse.Sdecimal) = 0, Documento.ParidadBimoneda, FuncGeneral.Sql2Vb(Row("paridadbimoneda"), FuncGeneral.TypeToUse.Sdecimal)))
                Documento.NetoBimoneda = CDbl(FuncGeneral.Sql2Vb(Row("NetoBimoneda"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.SubTotalBimoneda = CDbl(FuncGeneral.Sql2Vb(Row("SubTotalBimoneda"), FuncGeneral.TypeToUse.Sdecimal))
                Documento.TotalBimoneda = CDbl(FuncGeneral.Sql2Vb(Row("TotalBimoneda"), FuncGeneral.TypeToUse.Sdecimal))
                ' The UsuarioAprueba column feeds UsuarioAprueb.
                Documento.UsuarioAprueb = CStr(FuncGeneral.Sql2Vb(Row("UsuarioAprueba"), FuncGeneral.TypeToUse.schar))
                ' The approval date is compared under Option Compare Text against the fixed
                ' placeholder date. On a match the literal is used; otherwise the stored value is
                ' used. CDate then turns either one into a Date.
                Documento.FechaAprueb = CDate(IIf(FuncGeneral.Sql2Vb(Row("fechaaprueba"), FuncGeneral.TypeToUse.sDate) = "01/01/1900", "01/01/1900", FuncGeneral.Sql2Vb(Row("fechaaprueba"), FuncGeneral.TypeToUse.sDate)))
                ' Formatting to "Short Date" and parsing back drops the time of day. For example,
                ' a stored 14:30 approval becomes midnight of the same day. The round trip depends
                ' on the current culture's short date pattern.
                Documento.FechaAprueb = CDate((Format(Documento.FechaAprueb, "SHort Date")))
                ' Lowering swValidaDocto and then clearing BNuevo leaves Documento marked as an
                ' existing document with validation off once the copy ends.
                Documento.swValidaDocto = False
                Documento.BNuevo = False
                Documento.swNoValidaEnc = False
            Next

        End If

        ' ReturnOk is reached both when a row was copied and when the key matched nothing.
        Return ReturnOk
    End Function

End Class
