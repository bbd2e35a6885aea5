' Loads documento rows for this class in two ways. Some readers fill the instance and its oDetalle
' list of TDocumentoDetalle, one lists documents for an account into oDocumentos, and three find
' documents that point back at this one through reftipodocto and refcorrelativo. Each method opens
' its own SQL object on gStrConexion, reads through a SqlDataReader, and closes the connection on
' success or before rethrowing. The reference searches fill oDocumentosReferencian, ocotizaciones
' or oOTs with GenDocumento objects whose keys come from the row and which then load themselves
' through Read, so this instance's company, type and correlativo must already be set.
Imports System
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.SQL
Imports DraviFen.AccesoDatos.FuncionesSQL
Partial Public Class GenDocumento

#Region "Declaraciones"

    'datos

    'colecciones

#End Region
    ''' <summary>
    ''' Reads this document's header with GetSqlSelect and, when a row exists, its detail lines. The
    ''' Integer 1 is converted to "1" for the String return type whether or not a row was found, so
    ''' callers check gRecordFound instead.
    ''' </summary>
    Public Function Read() As String

        Dim Bd As SqlClient.SqlDataReader = Nothing : Dim Sql As String
        Dim oT As TDocumentoDetalle

        Dim Resp As SQL.Results

        Dim BD2 As New SQL(Me.gTimeOut)
        Try
            BD2.ConnectionOpen(gStrConexion)

            Sql = GetSqlSelect()
            Resp = BD2.Read(Sql, Bd)
            ' Only the first row is used; when gRecordFound is False the detail query is skipped
            ' and oDetalle is left untouched.
            gRecordFound = Bd.Read()
            If gRecordFound = True Then
                Load(Bd)
                ' The header reader must be closed before the next BD2.Read on the same
                ' connection, because a SqlDataReader holds its connection until it is closed.
                Bd.Close()
                ' This instance only supplies the detail select text; it is keyed on gTipoDocto
                ' and gCorrelativo as they stand after Load.
                oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                Sql = oT.GetSqlSelect()
                Resp = BD2.Read(Sql, Bd)
                While Bd.Read()
                    ' A fresh object per row keeps each detail line's values separate; rows are
                    ' appended to whatever oDetalle already holds.
                    oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                    oT.Load(Bd)
                    oDetalle.Add(oT)
                End While
            End If
            BD2.ConnectionClose()
            ' Set even when no header row matched.
            gRecordEnabled = True
            Return 1
        Catch ex As Exception
            ' Bd is still Nothing if the failure came before the first BD2.Read assigned it.
            If Bd IsNot Nothing Then Bd.Close()
            BD2.ConnectionClose()
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Same sequence as Read, but the header comes from GetSqlSelectdocto; the detail lines are
    ''' still keyed on gTipoDocto and gCorrelativo after Load.
    ''' </summary>
    Public Function ReadDocto() As String

        Dim Bd As SqlClient.SqlDataReader = Nothing : Dim Sql As String
        Dim oT As TDocumentoDetalle

        Dim Resp As SQL.Results
        Dim BD2 As New SQL(Me.gTimeOut)
        Try

            BD2.ConnectionOpen(gStrConexion)

            Sql = GetSqlSelectdocto()
            Resp = BD2.Read(Sql, Bd)
            gRecordFound = Bd.Read()
            If gRecordFound = True Then
                Load(Bd)
                Bd.Close()
                oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                Sql = oT.GetSqlSelect()
                Resp = BD2.Read(Sql, Bd)
                While Bd.Read()
                    oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                    oT.Load(Bd)
                    oDetalle.Add(oT)
                End While
            End If
            BD2.ConnectionClose()
            gRecordEnabled = True
            Return 1
        Catch ex As Exception
            BD2.ConnectionClose()
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' The header is selected by the given type and correlativo, while the detail query uses
    ''' gTipoDocto and gCorrelativo as Load leaves them.
    ''' </summary>
    Public Function Read(ByVal tTipoDocto As String, ByVal tCorrelativo As String) As String

        Dim Bd As SqlClient.SqlDataReader = Nothing : Dim Sql As String
        Dim oT As TDocumentoDetalle

        Dim Resp As SQL.Results
        Dim BD2 As New SQL(Me.gTimeOut)
        Try

            BD2.ConnectionOpen(gStrConexion)

            Sql = GetSqlSelect(tTipoDocto, tCorrelativo)
            Resp = BD2.Read(Sql, Bd)
            gRecordFound = Bd.Read()
            If gRecordFound = True Then
                Load(Bd)
                Bd.Close()
                oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                Sql = oT.GetSqlSelect()
                Resp = BD2.Read(Sql, Bd)
                While Bd.Read()
                    oT = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
                    oT.Load(Bd)
                    oDetalle.Add(oT)
                End While
            End If
            BD2.ConnectionClose()
            gRecordEnabled = True
            Return 1
        Catch ex As Exception
            BD2.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists each documento row that GetSqlSelect returns for a type and account. Each row becomes
    ''' a new GenDocumento filled by Load only, so no detail lines are read, and gRecordFound is not
    ''' changed.
    ''' </summary>
    Public Function Read(ByVal TipoDocto As String,
                         ByVal TipoCtaCte As String,
                         ByVal IdCtaCte As String) As String
        Dim Bd As SqlClient.SqlDataReader = Nothing
        Dim otdoc As GenDocumento
        Dim BD1 As New SQL(Me.gTimeOut)

        Try

            Dim Sql As String
            Sql = GetSqlSelect(TipoDocto, TipoCtaCte, IdCtaCte)
            BD1.ConnectionOpen(gStrConexion)
            Dim Resp As SQL.Results = BD1.Read(Sql, Bd)
            While Bd.Read()
                otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                otdoc.Load(Bd)
                ' oDocumentos is not reset here, so repeated calls accumulate entries.
                oDocumentos.Add(otdoc)
            End While
            BD1.ConnectionClose()

            Return 1
        Catch ex As Exception
            ' oConexion is checked because the failure can happen before ConnectionOpen, for
            ' example while GetSqlSelect builds the query.
            If BD1.oConexion IsNot Nothing Then BD1.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds documents of type TipoDocto whose reference points at this document (gTipoDocto,
    ''' gCorrelativo), skipping vigencia 'A' and ordering by aprobacion descending.
    ''' </summary>
    Public Function Referente(ByVal TipoDocto As String) As String
        Dim BD1 As SQL
        Dim Bd As SqlClient.SqlDataReader = Nothing
        Bd = Nothing
        Dim Resp As SQL.Results
        Dim Sql As String
        Dim otdoc As GenDocumento
        Try
            BD1 = New SQL(Me.gTimeOut)
            ' The \@ marker stands for a line break and is turned into vbCrLf after the tokens are
            ' replaced.
            Sql = "" & _
            "select tipodocto,ctacte,numero,Correlativo,aprobacion,vigencia " & _
            "from documento \@" & _
            "where empresa='$EMPRESA$' and reftipodocto='$REFTIPODOCTO$' and refcorrelativo=$CORRELATIVO$ and tipodocto='$TIPODOCTO$' \@" & _
            "and vigencia<>'A' order by aprobacion desc"


            Sql = Sql.Replace("$EMPRESA$", Vb2Sql(Me.gEmpresa, VariantType.String))
            ' $TIPODOCTO$ cannot match inside $REFTIPODOCTO$, because there the dollar sign
            ' precedes REF, so the order of these two replacements does not matter.
            Sql = Sql.Replace("$TIPODOCTO$", Vb2Sql(TipoDocto, VariantType.String))
            Sql = Sql.Replace("$REFTIPODOCTO$", Vb2Sql(Me.gTipoDocto, VariantType.String))
            Sql = Sql.Replace("$CORRELATIVO$", Vb2Sql(Me.gCorrelativo, VariantType.String))
            Sql = Sql.Replace("\@", vbCrLf)

            BD1.ConnectionOpen(gStrConexion)

            Resp = BD1.Read(Sql, Bd)
            ' A new Collection on each call, so results from earlier calls are discarded.
            oDocumentosReferencian = New Collection
            While Bd.Read()
                otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                otdoc.TipoDocto = Sql2Vb(Bd("tipodocto"), VariantType.String)
                otdoc.CtaCte = Sql2Vb(Bd("ctacte"), VariantType.String)
                otdoc.Numero = Sql2Vb(Bd("numero"), VariantType.String)
                otdoc.Correlativo = Sql2Vb(Bd("Correlativo"), VariantType.String)
                otdoc.Aprobacion = Sql2Vb(Bd("aprobacion"), VariantType.String)
                otdoc.Vigencia = Sql2Vb(Bd("vigencia"), VariantType.String)
                ' Read opens its own SQL object and connection, so it can run while Bd still
                ' occupies BD1's connection; it loads the referencing document's header and detail
                ' lines.
                otdoc.Read()
                oDocumentosReferencian.Add(otdoc)
            End While
            ' A blank GenDocumento is appended after the rows in every case, so two matches give a
            ' collection of three items and no matches give one.
            otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
            oDocumentosReferencian.Add(otdoc)

            BD1.ConnectionClose()
            ' Resp is converted to the String return type.
            Return Resp
        Catch ex As Exception
            If BD1 IsNot Nothing AndAlso BD1.oConexion IsNot Nothing Then BD1.ConnectionClose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows references two levels back: d2 rows are documents of type doctoOT that reference
    ''' this document, and d1 rows are documents of type DoctoCotizacion that reference a d2. Only
    ''' d1 is returned. Example: if OT Y references this document and quote Z references Y, Z is
    ''' returned; a quote referencing this document directly is not.
    ''' </summary>
    Public Function cotizacionesReferentes(ByVal doctoOT As String, ByVal DoctoCotizacion As String) As String
        Dim BD1 As SQL
        Dim Bd As SqlClient.SqlDataReader = Nothing
        Bd = Nothing
        Dim Resp As SQL.Results
        Dim Sql As String
        Dim otdoc As GenDocumento
        Try
            BD1 = New SQL(Me.gTimeOut)
            Sql = "" & _
            "select d1.tipodocto,d1.ctacte,d1.numero,d1.Correlativo,d1.aprobacion,d1.vigencia " & _
            " from documento d1 inner join documento d2 \@" & _
            " on d1.empresa=d2.empresa and d1.reftipodocto=d2.tipodocto and d1.refcorrelativo=d2.correlativo " & _
            "where d2.tipodocto='$DOCTOOT$' \@" & _
            " and d2.empresa='$EMPRESA$' and d1.tipodocto='$DOCTOCOTIZACON$' and d2.vigencia<>'A' and d1.vigencia <>'A' and  d2.reftipodocto='$TIPODOCTO$' \@" & _
            " and d2.refcorrelativo=$CORRELATIVO$"

            Sql = Sql.Replace("$EMPRESA$", Vb2Sql(Me.gEmpresa, VariantType.String))
            ' No parameter is named TipoDocto, so this is the instance's own member; it fills the
            ' d2.reftipodocto filter.
            Sql = Sql.Replace("$TIPODOCTO$", Vb2Sql(TipoDocto, VariantType.String))
            Sql = Sql.Replace("$DOCTOOT$", Vb2Sql(doctoOT, VariantType.String))
            Sql = Sql.Replace("$DOCTOCOTIZACON$", Vb2Sql(DoctoCotizacion, VariantType.String))
            Sql = Sql.Replace("$CORRELATIVO$", Vb2Sql(Me.gCorrelativo, VariantType.String))
            Sql = Sql.Replace("\@", vbCrLf)

            BD1.ConnectionOpen(gStrConexion)

            Resp = BD1.Read(Sql, Bd)
            ' Rebuilt on each call and filled as in Referente, including the trailing blank
            ' GenDocumento.
            ocotizaciones = New Collection
            While Bd.Read()
                otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                otdoc.TipoDocto = Sql2Vb(Bd("tipodocto"), VariantType.String)
                otdoc.CtaCte = Sql2Vb(Bd("ctacte"), VariantType.String)
                otdoc.Numero = Sql2Vb(Bd("numero"), VariantType.String)
                otdoc.Correlativo = Sql2Vb(Bd("Correlativo"), VariantType.String)
                otdoc.Aprobacion = Sql2Vb(Bd("aprobacion"), VariantType.String)
                otdoc.Vigencia = Sql2Vb(Bd("vigencia"), VariantType.String)
                otdoc.Read()
                ocotizaciones.Add(otdoc)
            End While
            otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
            ocotizaciones.Add(otdoc)

            BD1.ConnectionClose()
            Return Resp
        Catch ex As Exception
            If BD1 IsNot Nothing AndAlso BD1.oConexion IsNot Nothing Then BD1.ConnectionClose()
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' One level only: documents of type doctoOT, not voided, that reference this document by its
    ''' TipoDocto and gCorrelativo. With no ORDER BY, the row order is left to the server.
    ''' </summary>
    Public Function OTsReferentes(ByVal doctoOT As String) As String
        Dim BD1 As SQL
        Dim Bd As SqlClient.SqlDataReader = Nothing
        Bd = Nothing
        Dim Resp As SQL.Results
        Dim Sql As String
        Dim otdoc As GenDocumento
        Try
            BD1 = New SQL(Me.gTimeOut)
            Sql = "" & _
            "select tipodocto,ctacte,numero,Correlativo,aprobacion,vigencia " & _
            " from documento " & _
            "where tipodocto='$DOCTOOT$' and empresa='$EMPRESA$' and  reftipodocto='$TIPODOCTO$' and refcorrelativo='$CORRELATIVO$' and vigencia<>'A'"

            Sql = Sql.Replace("$EMPRESA$", Vb2Sql(Me.gEmpresa, VariantType.String))
            Sql = Sql.Replace("$TIPODOCTO$", Vb2Sql(TipoDocto, VariantType.String))
            Sql = Sql.Replace("$DOCTOOT$", Vb2Sql(doctoOT, VariantType.String))
            Sql = Sql.Replace("$CORRELATIVO$", Vb2Sql(Me.gCorrelativo, VariantType.String))
            Sql = Sql.Replace("\@", vbCrLf)

            BD1.ConnectionOpen(gStrConexion)

            Resp = BD1.Read(Sql, Bd)
            ' Reset on each call; it ends with the same trailing blank GenDocumento as Referente.
            oOTs = New Collection
            While Bd.Read()
                otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                otdoc.TipoDocto = Sql2Vb(Bd("tipodocto"), VariantType.String)
                otdoc.CtaCte = Sql2Vb(Bd("ctacte"), VariantType.String)
                otdoc.Numero = Sql2Vb(Bd("numero"), VariantType.String)
                otdoc.Correlativo = Sql2Vb(Bd("Correlativo"), VariantType.String)
                otdoc.Aprobacion = Sql2Vb(Bd("aprobacion"), VariantType.String)
                otdoc.Vigencia = Sql2Vb(Bd("vigencia"), VariantType.String)
                otdoc.Read()
                oOTs.Add(otdoc)
            End While
            otdoc = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
            oOTs.Add(otdoc)

            BD1.ConnectionClose()
            Return Resp
        Catch ex As Exception
            If BD1 IsNot Nothing AndAlso BD1.oConexion IsNot Nothing Then BD1.ConnectionClose()
            Throw ex
        End Try
    End Function
End Class
