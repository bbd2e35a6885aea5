' Option Compare Text makes string comparisons in this file case-insensitive. The file loads one
' document header row from the database into the shared Documento object, using the company,
' document type, account and number already set on that object as the key. LoadDocumento opens a
' VSQL connection under the class's Trans and fills a SQL template with the four keys. It reads at
' most one row and copies each column through FuncGeneral.Sql2Vb into a Documento property. It
' returns a code for found, not found, or no reader, and sets BNuevo to match, so callers must
' fill the keys before calling.
Option Compare Text

Imports brimeMex.brimeMex
Imports System.Data.SqlClient
Imports System.Text
Imports welreLix
Imports elvavelCommonDataAccess

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Returns ReturnOk when a row is read, ReturnVac when the query yields no row, and ReturnErr
    ''' when ExecuteSql gives back Nothing. On success the matching Documento properties are
    ''' overwritten from the row.
    ''' </summary>
    Public Function LoadDocumento() As Char
        Dim dbSql As New VSQL
        Dim rdo As SqlClient.SqlDataReader
        Dim SqlString As String
        Dim Sql As New System.Text.StringBuilder

        ' The connection uses Documento.ConexionGL and the class's Trans, so the read runs inside
        ' the same transaction as the caller's other work.
        dbSql.Open(Me.Documento.ConexionGL, Trans)

        ' Parameters left from an earlier use of dbSql are cleared. The keys below are inserted as
        ' text, not as parameters.
        dbSql.ClearParameter()
        Sql.Remove(0, Sql.Length)
        ' Documento is joined to tipodocumento on both empresa and tipodocto so each row also
        ' carries t.emision. FechaModif is converted with SQL Server style 121 (yyyy-mm-dd
        ' hh:mi:ss.mmm) into a text column named SysStamp, which keeps its milliseconds as a
        ' string.
        SqlString = "SELECT d.* , convert(varchar(30), d.FechaModif, 121) SysStamp, t.emision " & _
                    " FROM Documento d, tipodocumento t WHERE  " & _
                    " d.empresa = t.empresa and d.tipodocto=t.tipodocto and " & _
                    " d.Empresa = '$Empresa$' and " & _
                    "d.TipoDocto = '$TipoDocto$' and " & _
                    "d.CtaCte = '$CtaCte$' and " & _
                    "d.Numero = '$Numero$' "
        ' Each placeholder is replaced by the Vb2Sql output for its key. The template already
        ' wraps every placeholder in single quotes, so that output lands between them, as in
        ' d.Empresa = '<output>'.
        SqlString = Replace(SqlString, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, ClaseDatos.String))
        SqlString = Replace(SqlString, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, ClaseDatos.String))
        SqlString = Replace(SqlString, "$CtaCte$", Me.FuncGeneral.Vb2Sql(Documento.ctacte, ClaseDatos.String))
        SqlString = Replace(SqlString, "$Numero$", Me.FuncGeneral.Vb2Sql(Documento.Numero, ClaseDatos.String))

        Sql.Append(SqlString)
        dbSql.tSql = Sql.ToString()

        ' The empty argument runs the statement already stored in tSql.
        rdo = dbSql.ExecuteSql("")
        If Not IsNothing(rdo) Then
            ' Only the first row is read. If the four keys match several rows, the rest are
            ' ignored.
            If rdo.Read() Then
                Documento.Cliente = Me.FuncGeneral.Sql2Vb(rdo("cliente"), ClaseDatos.String)
                ' CtaCte and Numero are replaced with the values stored in the row, so Documento
                ' ends up holding the database's form of the keys rather than the caller's.
                Documento.ctacte = Me.FuncGeneral.Sql2Vb(rdo("CtaCte"), ClaseDatos.String)
                Documento.Numero = Me.FuncGeneral.Sql2Vb(rdo("Numero"), ClaseDatos.String)
                ' Each column is converted by the ClaseDatos kind given, so these fields take
                ' whatever Sql2Vb produces for that kind, including for NULL columns.
                Documento.Correlativo = Me.FuncGeneral.Sql2Vb(rdo("Correlativo"), ClaseDatos.Lon)
                Documento.Fecha = Me.FuncGeneral.Sql2Vb(rdo("Fecha"), ClaseDatos.Fecha)
                Documento.IdCtacte = Me.FuncGeneral.Sql2Vb(rdo("IdCtaCte"), ClaseDatos.String)
                Documento.Cliente = Me.FuncGeneral.Sql2Vb(rdo("Cliente"), ClaseDatos.String)
                Documento.Bodega = Me.FuncGeneral.Sql2Vb(rdo("Bodega"), ClaseDatos.String)
                ' Several properties differ in name from their columns: Local fills CodLocal,
                ' AnalisisE1 to AnalisisE30 fill Analisis1 to Analisis30, and Caja fills
                ' CajaOrigen.
                Documento.CodLocal = Me.FuncGeneral.Sql2Vb(rdo("Local"), ClaseDatos.String)
                Documento.Vendedor = Me.FuncGeneral.Sql2Vb(rdo("Vendedor"), ClaseDatos.String)
                Documento.CentroCosto = Me.FuncGeneral.Sql2Vb(rdo("CentroCosto"), ClaseDatos.String)
                Documento.FechaVcto = Me.FuncGeneral.Sql2Vb(rdo("FechaVcto"), ClaseDatos.Fecha)
                Documento.ListaPrecio = Me.FuncGeneral.Sql2Vb(rdo("ListaPrecio"), ClaseDatos.String)
                Documento.Analisis = Me.FuncGeneral.Sql2Vb(rdo("Analisis"), ClaseDatos.String)
                Documento.Analisis1 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE1"), ClaseDatos.String)
                Documento.Analisis2 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE2"), ClaseDatos.String)
                Documento.Analisis3 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE3"), ClaseDatos.String)
                Documento.Analisis4 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE4"), ClaseDatos.String)
                Documento.Analisis5 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE5"), ClaseDatos.String)
                Documento.Analisis6 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE6"), ClaseDatos.String)
                Documento.Analisis7 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE7"), ClaseDatos.String)
                Documento.Analisis8 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE8"), ClaseDatos.String)
                Documento.Analisis9 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE9"), ClaseDatos.String)
                Documento.Analisis10 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE10"), ClaseDatos.String)
                Documento.Analisis11 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE11"), ClaseDatos.String)
                Documento.Analisis12 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE12"), ClaseDatos.String)
                Documento.Analisis13 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE13"), ClaseDatos.String)
                Documento.Analisis14 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE14"), ClaseDatos.String)
                Documento.Analisis15 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE15"), ClaseDatos.String)
                Documento.Analisis16 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE16"), ClaseDatos.String)
                Documento.Analisis17 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE17"), ClaseDatos.String)
                Documento.Analisis18 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE18"), ClaseDatos.String)
                Documento.Analisis19 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE19"), ClaseDatos.String)
                Documento.Analisis20 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE20"), ClaseDatos.String)
                Documento.Analisis21 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE21"), ClaseDatos.String)
                Documento.Analisis22 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE22"), ClaseDatos.String)
                Documento.Analisis23 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE23"), ClaseDatos.String)
                Documento.Analisis24 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE24"), ClaseDatos.String)
                Documento.Analisis25 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE25"), ClaseDatos.String)
                Documento.Analisis26 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE26"), ClaseDatos.String)
                Documento.Analisis27 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE27"), ClaseDatos.String)
                Documento.Analisis28 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE28"), ClaseDatos.String)
                Documento.Analisis29 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE29"), ClaseDatos.String)
                Documento.Analisis30 = Me.FuncGeneral.Sql2Vb(rdo("AnalisisE30"), ClaseDatos.String)
                Documento.Zona = Me.FuncGeneral.Sql2Vb(rdo("Zona"), ClaseDatos.String)
                Documento.CajaOrigen = Me.FuncGeneral.Sql2Vb(rdo("Caja"), ClaseDatos.String)
                Documento.TipoCta = Me.FuncGeneral.Sql2Vb(rdo("TipoCta"), ClaseDatos.String)
                Documento.Moneda = Me.FuncGeneral.Sql2Vb(rdo("Moneda"), ClaseDatos.String)
                Documento.Paridad = Me.FuncGeneral.Sql2Vb(rdo("Paridad"), ClaseDatos.Lon)
                Documento.RefTipoDocto = Me.FuncGeneral.Sql2Vb(rdo("RefTipoDocto"), ClaseDatos.String)
                Documento.RefCorrelativo = Me.FuncGeneral.Sql2Vb(rdo("RefCorrelativo"), ClaseDatos.Lon)
                Documento.Neto = Me.FuncGeneral.Sql2Vb(rdo("Neto"), ClaseDatos.Lon)
                Documento.Subtotal = Me.FuncGeneral.Sql2Vb(rdo("SubTotal"), ClaseDatos.Lon)
                Documento.total = Me.FuncGeneral.Sql2Vb(rdo("Total"), ClaseDatos.Lon)
                Documento.NetoIngreso = Me.FuncGeneral.Sql2Vb(rdo("NetoIngreso"), ClaseDatos.Lon)
                Documento.SubtotalIngreso = Me.FuncGeneral.Sql2Vb(rdo("SubTotalIngreso"), ClaseDatos.Lon)
                Documento.totalIngreso = Me.FuncGeneral.Sql2Vb(rdo("TotalIngreso"), ClaseDatos.Lon)
                Documento.centraliza = Me.FuncGeneral.Sql2Vb(rdo("Centraliza"), ClaseDatos.String)
                Documento.Valoriza = Me.FuncGeneral.Sql2Vb(rdo("Valoriza"), ClaseDatos.String)
                Documento.Costeo = Me.FuncGeneral.Sql2Vb(rdo("Costeo"), ClaseDatos.String)
                Documento.Aprobacion = Me.FuncGeneral.Sql2Vb(rdo("Aprobacion"), ClaseDatos.String)
                Documento.TipoComprobante = Me.FuncGeneral.Sql2Vb(rdo("TipoComprobante"), ClaseDatos.String)
                Documento.NroComprobante = Me.FuncGeneral.Sql2Vb(rdo("NroComprobante"), ClaseDatos.Lon)
                Documento.FechaComprobante = Me.FuncGeneral.Sql2Vb(rdo("FechaComprobante"), ClaseDatos.Fecha)
                Documento.PeriodoLibro = Me.FuncGeneral.Sql2Vb(rdo("PeriodoLibro"), ClaseDatos.Lng)
                Documento.FactorMonto = Me.FuncGeneral.Sql2Vb(rdo("FactorMonto"), ClaseDatos.Lng)
                Documento.FactorMontoProyectado = Me.FuncGeneral.Sql2Vb(rdo("FactorMontoProyectado"), ClaseDatos.Lng)
                Documento.TipoCtaCte = Me.FuncGeneral.Sql2Vb(rdo("TipoCtaCte"), ClaseDatos.String)
                Documento.Glosa = Me.FuncGeneral.Sql2Vb(rdo("Glosa"), ClaseDatos.String)
                ' Comentario is built from Comentario1 to Comentario4 joined in order with no
                ' separator. For example, "AB" and "CD" with two empty parts give "ABCD".
                Documento.Comentario = Me.FuncGeneral.Sql2Vb(rdo("Comentario1"), ClaseDatos.String) & Me.FuncGeneral.Sql2Vb(rdo("Comentario2"), ClaseDatos.String) & Me.FuncGeneral.Sql2Vb(rdo("Comentario3"), ClaseDatos.String) & Me.FuncGeneral.Sql2Vb(rdo("Comentario4"), ClaseDatos.String)
                Documento.Estado = Me.FuncGeneral.Sql2Vb(rdo("Estado"), ClaseDatos.String)
                Documento.FechaEstado = Me.FuncGeneral.Sql2Vb(rdo("FechaEstado"), ClaseDatos.Fecha)
                Documento.Vigencia = Me.FuncGeneral.Sql2Vb(rdo("Vigencia"), ClaseDatos.String)
                Documento.Emitido = Me.FuncGeneral.Sql2Vb(rdo("Emitido"), ClaseDatos.Boolean)
                ' The select adds the emision column from tipodocumento, and Emision is read from
                ' the reader by that column name.
                Documento.Emision = Me.FuncGeneral.Sql2Vb(rdo("Emision"), ClaseDatos.Boolean)
                Documento.PorcentajeAsignado = Me.FuncGeneral.Sql2Vb(rdo("PorcentajeAsignado"), ClaseDatos.Lon)
                Documento.Adjuntos = Me.FuncGeneral.Sql2Vb(rdo("Adjuntos"), ClaseDatos.Boolean)
                Documento.Direccion = Me.FuncGeneral.Sql2Vb(rdo("Direccion"), ClaseDatos.String)
                Documento.Ciudad = Me.FuncGeneral.Sql2Vb(rdo("Ciudad"), ClaseDatos.String)
                Documento.comuna = Me.FuncGeneral.Sql2Vb(rdo("Comuna"), ClaseDatos.String)
                Documento.EstadoDir = Me.FuncGeneral.Sql2Vb(rdo("EstadoDir"), ClaseDatos.String)
                Documento.pais = Me.FuncGeneral.Sql2Vb(rdo("Pais"), ClaseDatos.String)
                Documento.Contacto = Me.FuncGeneral.Sql2Vb(rdo("Contacto"), ClaseDatos.String)
                Documento.FechaModif = Me.FuncGeneral.Sql2Vb(rdo("FechaModif"), ClaseDatos.Fecha)
                Documento.FechaUModif = Me.FuncGeneral.Sql2Vb(rdo("FechaUModif"), ClaseDatos.Fecha)
                Documento.UsuarioModif = Me.FuncGeneral.Sql2Vb(rdo("UsuarioModif"), ClaseDatos.String)
                ' SysStamp takes the style-121 text built in the select, not FechaModif itself.
                Documento.SysStamp = Me.FuncGeneral.Sql2Vb(rdo("SysStamp"), ClaseDatos.String)
                ' The Pago column fills PagoDocto, and drcondpago fills DrCondPago.
                Documento.PagoDocto = Me.FuncGeneral.Sql2Vb(rdo("Pago"), ClaseDatos.Lon)
                Documento.Donacion = Me.FuncGeneral.Sql2Vb(rdo("Donacion"), ClaseDatos.Lon)
                Documento.DrCondPago = Me.FuncGeneral.Sql2Vb(rdo("drcondpago"), ClaseDatos.Lon)
                Documento.PorcDr1 = Me.FuncGeneral.Sql2Vb(rdo("PorcDr1"), ClaseDatos.Lon)
                Documento.PorcDr2 = Me.FuncGeneral.Sql2Vb(rdo("PorcDr2"), ClaseDatos.Lon)
                Documento.PorcDr3 = Me.FuncGeneral.Sql2Vb(rdo("PorcDr3"), ClaseDatos.Lon)
                Documento.PorcDr4 = Me.FuncGeneral.Sql2Vb(rdo("PorcDr4"), ClaseDatos.Lon)
                Documento.ParidadAdic = Me.FuncGeneral.Sql2Vb(rdo("Paridadadic"), ClaseDatos.Lon)
                ' A stored value that converts to 0 leaves ParidadBimoneda as it was, and any
                ' other value replaces it. For example, stored 0 with a current 950 keeps 950,
                ' while stored 940 sets 940. IIf evaluates both branches, so the column is read
                ' and converted twice.
                Documento.ParidadBimoneda = IIf(Me.FuncGeneral.Sql2Vb(rdo("paridadbimoneda"), ClaseDatos.Lon) = 0, Documento.ParidadBimoneda, Me.FuncGeneral.Sql2Vb(rdo("paridadbimoneda"), ClaseDatos.Lon))
                Documento.NetoBimoneda = Me.FuncGeneral.Sql2Vb(rdo("NetoBimoneda"), ClaseDatos.Lon)
                Documento.SubTotalBimoneda = Me.FuncGeneral.Sql2Vb(rdo("SubTotalBimoneda"), ClaseDatos.Lon)
                Documento.TotalBimoneda = Me.FuncGeneral.Sql2Vb(rdo("TotalBimoneda"), ClaseDatos.Lon)
                ' BNuevo False marks the document as already existing in the table.
                Documento.BNuevo = False
                ' The reader is closed before returning on both the found and not-found paths.
                rdo.Close()
                Return Me.ReturnOk
            Else
                ' When no row is found, BNuevo becomes True and every other Documento property
                ' keeps the value the caller set, including the four keys.
                Documento.BNuevo = True
                rdo.Close()
                Return Me.ReturnVac
            End If
        Else
            ' When there is no reader, nothing on Documento changes, BNuevo included.
            Return Me.ReturnErr
        End If
    End Function


End Class
