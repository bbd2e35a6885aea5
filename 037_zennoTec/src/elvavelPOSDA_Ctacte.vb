' Loads a customer account into the shared CtaCte object and measures its credit exposure and
' overdue position from two sources: posted accounting movements in con_movcom and sales documents
' in Documento that are not yet posted. Each query is a text template whose $NAME$ placeholders
' are filled from CtaCte and the arguments, run through a VSQL connection, and answered with one
' of the status chars ReturnVac, ReturnOk or ReturnErr, or with a computed value. CtaCte is both
' input and output: the caller sets Empresa and ConexionGL, and LoadCtaCte fills Id, rut and
' RetrasoCredito, which the later checks read, so LoadCtaCte runs first. Show_saldos leaves its
' rows in ReturnDS, and CargarColeccionPendientes reads those column names back into a caller's
' collection; LlenadoDTR and LlenadoDTD put empty tables that have only columns into the same
' field. Option Compare Text makes the = and <> string tests, such as ModoCtacte = "L", ignore
' case.
Option Compare Text

Imports System.Text
Imports welreLix
Imports brimeMex.brimeMex

Public Class elvavelPOSDA_Ctacte

    ''' <summary>
    ''' Shared account state. Empresa and ConexionGL must be set before any call. LoadCtaCte and
    ''' LoadLimiteCredito write the remaining properties that the balance and overdue queries read.
    ''' </summary>
    Public CtaCte As ICtaCte
    Public CtaCteP As ICtaCte
    ''' <summary>
    ''' Output slot for the methods that return a table (Show_saldos, LlenadoDTR, LlenadoDTD). Each
    ''' call overwrites it, so read it before the next such call.
    ''' </summary>
    Public ReturnDS As DataSet
    ''' <summary>
    ''' Handed to every CN.Open/cn.Open call that takes a transaction, so those queries run on
    ''' whatever transaction this field holds. LlenadoDTR, LlenadoDTD and LoadDiasMora pass Nothing
    ''' instead.
    ''' </summary>
    Dim Trans As System.Data.SqlClient.SqlTransaction
    ''' <summary>
    ''' Converter between database values and VB values (Sql2Vb) and between VB values and SQL
    ''' literal text (Vb2Sql), keyed by a FlexType.
    ''' </summary>
    Dim FuncDA As New welreLix.BeldaRio
    ''' <summary>
    ''' Status codes returned as Char. "0" means the query ran but found no row, "1" means rows were
    ''' found, and "2" means the reader or dataset came back as Nothing.
    ''' </summary>
    Dim ReturnVac As Char = "0"
    Dim ReturnOk As Char = "1"
    Dim ReturnErr As Char = "2"

    ''' <summary>
    ''' Scratch reference that CargarColeccionPendientes reassigns to each collection item in turn.
    ''' It holds no state between calls.
    ''' </summary>
    Dim Pend As ICreditos

    ''' <summary>
    ''' Reads one account row by code and copies it into CtaCte. ReturnOk sets BNuevo False,
    ''' ReturnVac sets BNuevo True, and ReturnErr leaves CtaCte untouched. ttipocta and
    ''' CtaCte.Empresa filter the query only in the non-EsSap branch.
    ''' </summary>
    Public Function LoadCtaCte(ByVal CodCliente As String, ByVal ttipocta As String) As Char

        Dim ds As DataSet
        Dim CN As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New StringBuilder()

        ds = New DataSet
        CN.Open(CtaCte.ConexionGL, Trans)
        CN.ClearParameter()
        sbSQL.Remove(0, sbSQL.Length)

        ' This branch queries by ctacte alone. The $EMPRESA$ and $TIPOCTACTE$ replacements below
        ' find nothing to replace here. Constant columns are aliased to the same names as the
        ' other branch so that one set of dr.Item reads serves both.
        If CtaCte.EsSap Then
            ' The account gives only its name, place and credit limit; the other columns read below are blank.
            tSql = "  select ctacte, razonsocial, ciudad, comuna, pais, '' calle ,Limitecredito, '' Nombredireccion, '' region,'' rut, ' 'telefonoCliente1,'' telefonocliente2, " & _
                " '' codlegal, '' sigla, '' giro, '' direccion, '' telefono, '' fax, '' email, '' codpostal, '' modoenvio, '' comentario1, '' comentario2, '' comentario3, '' comentario4, " & _
                " '' grupo, '' tipo, '' vigencia, '' direccionenvio, ciudad CiudadEnvio, comuna ComunaEnvio, '' EstadoEnvio, pais PaisEnvio, '' contacto, '' ejecutivo, '' listaprecio, " & _
                " '' moneda, 'N' Bloqueado, '' comentariobloqueo, '' condpago, '' zona, null vigenciacredito, 0 retrasocredito, 0 porcdr1, 0 porcdr2, 0 porcdr3, 0 porcdr4 " & _
                "   from  Ctacte where ctacte = '$CTACTE$'"
        Else
            ' Left join, so an account whose DireccionEnvio matches no ctactedirecciones row still
            ' loads, with NULL shipping city, comuna, state and country. Bloqueado is derived from
            ' vigencia: 'B' gives 'S' and any other value gives 'N'.
            tSql = " SELECT c.*,  dir.comuna ComunaEnvio, dir.estado Estadoenvio, dir.pais PaisEnvio,  dir.ciudad CiudadEnvio  ,case when c.vigencia = 'B' then 'S' else 'N' end 'Bloqueado' " & _
                " FROM CtaCte c left join" & _
                " ctactedirecciones dir " & _
                " on  c.Empresa = Dir.Empresa" & _
                " And c.Ctacte = Dir.Ctacte" & _
                " And c.TipoCtaCte = Dir.TipoCtaCte " & _
                " and c.direccionenvio = dir.direccion " & _
                " Where c.EMPRESA='$EMPRESA$' and c.TipoCtaCte='$TIPOCTACTE$' and c.CtaCte='$CTACTE$' " & _
                " "
        End If

        ' Quotes are doubled before substitution so that a value stays inside its SQL literal. For
        ' example, O'Hara becomes 'O''Hara'.
        tSql = Replace(tSql, "$TIPOCTACTE$", Replace(ttipocta, "'", "''"))
        tSql = Replace(tSql, "$CTACTE$", Replace(CodCliente, "'", "''"))
        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        sbSQL.Append(tSql)
        CN.tSql = sbSQL.ToString()
        ' A Nothing reader is the only case reported as ReturnErr. An empty result is ReturnVac.
        dr = (CN.ExecuteSql())
        If Not IsNothing(dr) Then
            ' Only the first row is read. The key (empresa, tipo, ctacte) is expected to match at
            ' most one account.
            If dr.Read() Then
                CtaCte.Cliente = FuncDA.Sql2Vb(dr.Item("ctacte"), FlexType.Texto)
                CtaCte.RazonSocial = FuncDA.Sql2Vb(dr.Item("RazonSocial"), FlexType.Texto)
                CtaCte.rut = FuncDA.Sql2Vb(dr.Item("codlegal"), FlexType.Texto)
                CtaCte.sigla = FuncDA.Sql2Vb(dr.Item("SIGLA"), FlexType.Texto)
                CtaCte.giro = FuncDA.Sql2Vb(dr.Item("GIRO"), FlexType.Texto)
                CtaCte.Direccion = FuncDA.Sql2Vb(dr.Item("DIRECCION"), FlexType.Texto)
                CtaCte.telefono = FuncDA.Sql2Vb(dr.Item("TELEFONO"), FlexType.Texto)
                CtaCte.fax = FuncDA.Sql2Vb(dr.Item("FAX"), FlexType.Texto)
                CtaCte.email = FuncDA.Sql2Vb(dr.Item("EMAIL"), FlexType.Texto)
                CtaCte.codPostal = FuncDA.Sql2Vb(dr.Item("CODPOSTAL"), FlexType.Texto)
                CtaCte.ModoEnvio = FuncDA.Sql2Vb(dr.Item("MODOENVIO"), FlexType.Texto)
                ' The four comment columns are joined without separators. For example, "abc" and
                ' "def" with two empty columns give "abcdef".
                CtaCte.Comentario = FuncDA.Sql2Vb(dr.Item("COMENTARIO1"), FlexType.Texto) & FuncDA.Sql2Vb(dr.Item("COMENTARIO2"), FlexType.Texto) & FuncDA.Sql2Vb(dr.Item("COMENTARIO3"), FlexType.Texto) & FuncDA.Sql2Vb(dr.Item("COMENTARIO4"), FlexType.Texto)
                CtaCte.Grupo = FuncDA.Sql2Vb(dr.Item("GRUPO"), FlexType.Texto)
                CtaCte.TipoC = FuncDA.Sql2Vb(dr.Item("TIPO"), FlexType.Texto)
                CtaCte.Vigencia = FuncDA.Sql2Vb(dr.Item("vigencia"), FlexType.Texto)
                CtaCte.DireccionEnvio = FuncDA.Sql2Vb(dr.Item("DireccionEnvio"), FlexType.Texto)
                ' Ciudad, Comuna, EstadoDir and Pais come from the shipping address joined above,
                ' not from the address columns of the account row itself.
                CtaCte.Ciudad = FuncDA.Sql2Vb(dr.Item("CIUDADEnvio"), FlexType.Texto)
                CtaCte.Comuna = FuncDA.Sql2Vb(dr.Item("COMUNAEnvio"), FlexType.Texto)
                CtaCte.EstadoDir = FuncDA.Sql2Vb(dr.Item("ESTADOEnvio"), FlexType.Texto)
                CtaCte.Pais = FuncDA.Sql2Vb(dr.Item("PAISEnvio"), FlexType.Texto)
                CtaCte.Contacto = FuncDA.Sql2Vb(dr.Item("CONTACTO"), FlexType.Texto)


                ' Id takes the caller's code as given, while Cliente keeps the value stored in the
                ' row. The balance queries key on Id.
                CtaCte.Id = CodCliente
                CtaCte.CodLegal = FuncDA.Sql2Vb(dr.Item("CodLegal"), FlexType.Texto)
                CtaCte.RazonSocial = FuncDA.Sql2Vb(dr.Item("RazonSocial"), FlexType.Texto)
                CtaCte.Ejecutivo = FuncDA.Sql2Vb(dr.Item("Ejecutivo"), FlexType.Texto)
                CtaCte.LPrecio = FuncDA.Sql2Vb(dr.Item("ListaPrecio"), FlexType.Texto)
                CtaCte.LimMoneda = FuncDA.Sql2Vb(dr.Item("Moneda"), FlexType.Texto)
                ' Reads the 'S'/'N' column computed in the SQL, so IsBloqueado follows vigencia
                ' 'B' in the non-EsSap branch and is always 'N' for EsSap.
                CtaCte.IsBloqueado = FuncDA.Sql2Vb(dr.Item("Bloqueado"), FlexType.YesNo)
                CtaCte.ComenBloqueo = FuncDA.Sql2Vb(dr.Item("ComentarioBloqueo"), FlexType.Texto)
                CtaCte.condpago = FuncDA.Sql2Vb(dr.Item("CondPago"), FlexType.Texto)
                CtaCte.Zona = FuncDA.Sql2Vb(dr.Item("Zona"), FlexType.Texto)
                CtaCte.LimiteCredito = FuncDA.Sql2Vb(dr.Item("LimiteCredito"), FlexType.Numerico)
                CtaCte.VigenciaCredito = FuncDA.Sql2Vb(dr.Item("VigenciaCredito"), FlexType.Fecha)
                CtaCte.RetrasoCredito = FuncDA.Sql2Vb(dr.Item("RetrasoCredito"), FlexType.Entero)
                CtaCte.PorcDr1 = FuncDA.Sql2Vb(dr.Item("PorcDr1"), FlexType.Numerico)
                CtaCte.PorcDr2 = FuncDA.Sql2Vb(dr.Item("PorcDr2"), FlexType.Numerico)
                CtaCte.PorcDr3 = FuncDA.Sql2Vb(dr.Item("PorcDr3"), FlexType.Numerico)
                CtaCte.PorcDr4 = FuncDA.Sql2Vb(dr.Item("PorcDr4"), FlexType.Numerico)

                ' BNuevo tells the caller whether the account already exists (False) or must be
                ' created (True).
                CtaCte.BNuevo = False
                dr.Close()
                Return ReturnOk
            Else
                CtaCte.BNuevo = True
                dr.Close()
                Return ReturnVac
            End If
        Else
            ' No row was read, so the reader is not closed here.
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Replaces the credit limit fields in CtaCte with figures for every account of the same
    ''' Empresa that shares CtaCte.rut. The query filters on CtaCte.rut, not on CodCliente, so rut
    ''' must already be loaded.
    ''' </summary>
    Public Function LoadLimiteCredito(ByVal CodCliente As String) As Char

        Dim ds As DataSet
        Dim CN As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New StringBuilder()

        ds = New DataSet
        CN.Open(CtaCte.ConexionGL, Trans)
        CN.ClearParameter()
        sbSQL.Remove(0, sbSQL.Length)

        ' An aggregate without GROUP BY returns one row even when nothing matches. In that case
        ' LimiteCredito is NULL and VigenciaCredito falls back to '01/01/1900', so a successful
        ' query takes the ReturnOk path. For example, two accounts with limits 500 and 300 and
        ' delays 10 and 30 give 800 and 30.
        tSql = "select sum(LimiteCredito)LimiteCredito, coalesce(max(VigenciaCredito), '01/01/1900') VigenciaCredito , " & _
                " max(retrasoCredito) retrasoCredito  from ctacte " & _
                " WHERE Empresa='$EMPRESA$' and CodLegal='$CODLEGAL$' "
        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        tSql = Replace(tSql, "$CODLEGAL$", Replace(CtaCte.rut, "'", "''"))

        sbSQL.Append(tSql)
        CN.tSql = sbSQL.ToString()
        dr = (CN.ExecuteSql())
        If Not IsNothing(dr) Then
            ' All three values overwrite what LoadCtaCte loaded for the single account.
            If dr.Read() Then
                CtaCte.LimiteCredito = FuncDA.Sql2Vb(dr.Item("LimiteCredito"), FlexType.Numerico)
                CtaCte.VigenciaCredito = FuncDA.Sql2Vb(dr.Item("VigenciaCredito"), FlexType.Fecha)
                CtaCte.RetrasoCredito = FuncDA.Sql2Vb(dr.Item("RetrasoCredito"), FlexType.Entero)

                dr.Close()
                Return ReturnOk
            Else
                dr.Close()
                Return ReturnVac
            End If
        Else
            Return ReturnErr
        End If
    End Function


    ''' <summary>
    ''' Adds the customer's open balance to SumSaldo, which is ByRef and is not reset, so any value
    ''' the caller passes in is included in the total. The result combines posted movements,
    ''' documents not yet posted, and the unassigned share of projected documents. The document
    ''' Tipodocto/Numero is left out so that it is not counted against its own credit check.
    ''' </summary>
    Public Function Check_Credito(ByVal CodCliente As String, ByVal ModoCtacte As String, ByVal auxcliente As Long, _
                                     ByVal Tipodocto As String, ByVal Numero As String, ByRef SumSaldo As Double, ByVal fechacontab As Date) As Char
        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder

        Dim EOF As Boolean = False
        Dim ds As New DataSet
        EOF = False


        cn.Open(CtaCte.ConexionGL, Trans)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' Posted movements are included only when an auxiliary column number is given, and, in
        ' mode "L", only when rut is known. The document part below always runs.
        If auxcliente > 0 And (ModoCtacte <> "L" Or Len(CtaCte.rut) <> 0) Then

            ' Each "\" later becomes a line break. That line break ends each "--" SQL comment at
            ' its own line instead of letting it swallow the rest of the statement. The trailing
            ' UNION ALL joins this part to the document sums that follow.
            tSql = "SELECT sum(m.debe_Origen-m.haber_origen) Saldo " & _
                  "\FROM con_movcom m, con_ctacon c  " & _
                   "\WHERE  m.empresa='$EMPRESA$'and  m.aux_valor$AUX$='$CONTABCTACTE$' " & _
                   "\and m.estado in ('A', 'C') and c.Tipo_Cuenta in ('AC', 'PA') " & _
                   "\--and (m.Proceso<>'APERTURA' or m.Proceso is null) and c.ind_analisis='S' " & _
                   "\and m.fecha >= '$FechaApContab$' and c.ind_analisis='S' " & _
                   "\and m.empresa=c.empresa and m.cuenta=c.cuenta " & _
                   "\--and m.empresa=(+) td.empresa and m.Tipo_Documento =(+) td.codigo and 'CON_TIPDOC' =[+]td.tipo " & _
                   "\and not (m.Tipo_Documento='$TIPODOCTO$' and '$REFERENCIA$' =  " & _
                     "\(Select (case when  (isnumeric(t.seriedocto) = 0  " & _
                     "\and coalesce(t.seriedocto,'') <> '' ) then m.referencia else ( case when len(m.referencia) < t.largonumero " & _
                         "\then case when t.seriedocto = '0' then replicate( '0', t.largonumero-len(m.referencia) + t.largoserie) + m.referencia " & _
                         "\else replicate( '0', t.largonumero-len(m.referencia)) + m.referencia end else m.referencia   end) end) as 'Referencia' " & _
                     "\from tipodocumento t where t.tipodocto='$TIPODOCTO$' and t.empresa=m.empresa )) " & _
                   "\UNION ALL " & _
                   "\"

        End If

        ' Each document line counts its payment line amount, or the document total when there is
        ' no payment line or its amount is 0, times FactorMonto. Payment lines with tipopago 'T',
        ' and payment codes whose gen_pagoventas texto5 is 'N', are left out.
        tSql += "Select sum((" & _
                    "case when coalesce(p.monto,0)=0 then d.total else " & _
                    "coalesce(p.monto,0)" & _
                    " end)" & _
                    " * d.factormonto) Saldo " & _
                "\FROM Documento d $SWCODLEGALF$  left outer join documentop p on " & _
                "\d.empresa = p.empresa   and d.TipoDocto=p.TipoDocto and d.Correlativo=p.Correlativo " & _
                "\left outer join (Select * from gen_tabcod where tipo='gen_pagoventas' and empresa ='$EMPRESA$') cc on " & _
                "\p.empresa = cc.empresa and p.codigopago = cc.codigo   " & _
                "\ WHERE  $SWCODLEGALW$ d.empresa='$EMPRESA$'  and d.TipoCtaCte='$TIPOCTACTE$' " & _
                "\and d.Centraliza='' and d.Aprobacion='S' and d.Vigencia<>'A' and d.FactorMonto<>0 and d.Total<>0 " & _
                "\and not (d.TipoDocto='$TIPODOCTO$' and d.Numero='$REFERENCIA$') " & _
                "\and coalesce(p.tipopago,'') <> 'T' and coalesce(cc.texto5,'') <> 'N' " & _
                "\   UNION ALL " & _
                "\Select sum((" & _
                    "case when coalesce(p.monto,0)=0 then d.total else " & _
                    "coalesce(p.monto,0)" & _
                    " end)" & _
                    " * d.factormontoProyectado*(1-d.PorcentajeAsignado/100)) Saldo " & _
                "\FROM Documento d $SWCODLEGALF$  left outer join documentop p on " & _
                "\d.empresa = p.empresa   and d.TipoDocto=p.TipoDocto and d.Correlativo=p.Correlativo " & _
                "\left outer join (Select * from gen_tabcod where tipo='gen_pagoventas' and empresa ='$EMPRESA$') cc on " & _
                "\p.empresa = cc.empresa and p.codigopago = cc.codigo    " & _
                "\WHERE  $SWCODLEGALW$ d.empresa='$EMPRESA$'  and d.TipoCtaCte='$TIPOCTACTE$' " & _
                "\and d.Centraliza='' and d.Aprobacion='S' and d.Vigencia='S' and d.FactorMontoProyectado<>0 and d.Total<>0 and d.PorcentajeAsignado<100 " & _
                "\and not (d.TipoDocto='$TIPODOCTO$' and d.Numero='$REFERENCIA$') " & _
                "\and coalesce(p.tipopago,'') <> 'T' and coalesce(cc.texto5,'') <> 'N' " & _
                "\"


        '' Parche para soportar soluciones retail que tienen la 
        '' ctacte en el runt del cliente

        If (ModoCtacte = "L") Then
            ' In mode "L", documents are matched through any ctacte row whose codlegal equals rut,
            ' so documents of every account sharing the rut are summed. The $CONTABCTACTE$ inside
            ' this text is filled in further down.
            tSql = Replace(tSql, "$SWCODLEGALF$", " inner join ctacte c on d.empresa = c.empresa and d.idctacte = c.ctacte " & _
             " and d.tipoctacte = c.tipoctacte and c.codlegal = '$CONTABCTACTE$'")
            tSql = Replace(tSql, "$SWCODLEGALW$", " ")


        Else
            ' In the other modes, documents are matched directly on IdCtaCte. The inserted
            ' $CTACTE$ is filled in later, so these two replacements must come before the value
            ' substitutions.
            tSql = Replace(tSql, "$SWCODLEGALF$", " ")
            tSql = Replace(tSql, "$SWCODLEGALW$", " d.IdCtaCte='$CTACTE$' AND ")
        End If

        ' Turns the "\" markers into line breaks before any value is inserted. A "\" inside a
        ' value substituted later is therefore kept as is.
        tSql = Replace(tSql, "\", vbCrLf)
        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        ' Selects the auxiliary column by number. For example, auxcliente 3 turns m.aux_valor$AUX$
        ' into m.aux_valor3.
        tSql = Replace(tSql, "$AUX$", Format(auxcliente))
        tSql = Replace(tSql, "$CTACTE$", FuncDA.Vb2Sql(CtaCte.Id, FlexType.Texto))
        tSql = Replace(tSql, "$TIPOCTACTE$", FuncDA.Vb2Sql("Cliente", FlexType.Texto))
        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Vb2Sql(Tipodocto, FlexType.Texto))
        tSql = Replace(tSql, "$REFERENCIA$", FuncDA.Vb2Sql(Numero, FlexType.Texto))
        ' The accounting side is keyed by rut in mode "L" and by the account Id otherwise, which
        ' matches how documents are matched above.
        tSql = Replace(tSql, "$CONTABCTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))
        tSql = Replace(tSql, "$FechaApContab$", FuncDA.Vb2Sql(fechacontab, FlexType.Fecha))


        sbSQL.Append(tSql)

        cn.tSql = sbSQL.ToString()
        dr = cn.ExecuteSql()

        EOF = False

        If Not IsNothing(dr) Then
            If dr.Read() Then

                Do While Not EOF
                    ' Each UNION ALL branch returns one sum row, so this loop adds up to three
                    ' partial balances.
                    SumSaldo += FuncDA.Sql2Vb(dr.Item("Saldo"), FlexType.Numerico)
                    If Not dr.Read() Then
                        EOF = True
                    End If
                Loop

                dr.Close()
                Return ReturnOk
            Else
                dr.Close()
                Return ReturnVac
            End If
        Else
            Return ReturnErr
        End If

    End Function


    ''' <summary>
    ''' Returns True and sets SaldoCC only when the movements posted for one document (Tipodocto
    ''' plus Numero) add up to more than zero. An empty or failed query yields Nothing, which
    ''' converts to False for this Boolean, and SaldoCC is left unchanged.
    ''' </summary>
    Public Function LoadSaldoContab(ByVal ModoCtacte As String, ByVal auxcliente As Long, _
                                  ByVal Tipodocto As String, ByVal Numero As String, ByVal SysFormatNumB As String, ByVal tipoctacte As String, _
                                  Optional ByRef SaldoCC As Double = 0) As Boolean
        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder
        Dim Saldo As Double
        Dim EOF As Boolean = False
        Dim ds As New DataSet
        EOF = False

        ' When a tipoctacte is given, an auxiliary column number is required. auxcliente = Nothing
        ' is true when the Long is 0.
        If tipoctacte <> "" Then
            If auxcliente = Nothing Then
                Return False
            End If
        End If

        cn.Open(CtaCte.ConexionGL, Trans)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' Unlike the other queries, opening movements (Proceso 'APERTURA') are excluded here.
        ' Tipo_Documento is compared with at most the first 20 characters of the type.
        tSql = "SELECT c.Descripcion Cuenta, m.Tipo_Comprobante, m.Correlativo, m.Fecha, m.FechaVcto, " & _
                    "(m.debe_Origen-m.haber_origen) Saldo " & _
                    "FROM con_movcom m, con_ctacon c " & _
                    "WHERE m.empresa='$EMPRESA$' $WHERECTACTE$" & _
                    "and m.estado in ('A', 'C') " & _
                    "and c.Tipo_Cuenta in ('AC', 'PA') " & _
                    "and (m.Proceso<>'APERTURA' or m.Proceso is null) " & _
                    "and m.Tipo_Documento=left('$TIPODOCTO$',20) and ( m.Referencia='$NUMERO$' or m.referencia = '$NumeroCeros$' ) and m.empresa=c.empresa and m.cuenta=c.cuenta ORDER BY 4,2,3,1"

        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Vb2Sql(Tipodocto, FlexType.Texto))
        tSql = Replace(tSql, "$NUMERO$", FuncDA.Vb2Sql(Numero, FlexType.Texto))

        ' A numeric Numero adds a second reference candidate built from its Double value, which
        ' drops leading zeros. For example, "000123" gives 123, so a reference stored in either
        ' form can match.
        If IsNumeric(Numero) Then
            tSql = Replace(tSql, "$NumeroCeros$", FuncDA.Vb2Sql(CDbl(Numero), FlexType.Texto))
        Else
            tSql = Replace(tSql, "$NumeroCeros$", FuncDA.Vb2Sql(Numero, FlexType.Texto))
        End If


        ' With no auxiliary column, no account filter is applied, and the movements of that
        ' document are summed across the whole Empresa.
        If auxcliente = Nothing Then
            tSql = Replace(tSql, "$WHERECTACTE$", "")
        Else
            ' Movements whose auxiliary value is empty also count, alongside those carrying this
            ' account's code.
            tSql = Replace(tSql, "$WHERECTACTE$", "and (m.aux_valor$AUX$='$CTACTE$' or COALESCE(m.aux_valor$AUX$,'')='') ")
            tSql = Replace(tSql, "$AUX$", Format(auxcliente))
            tSql = Replace(tSql, "$CTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))
            tSql = Replace(tSql, "$CONTABCTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))
        End If

        sbSQL.Append(tSql)

        cn.tSql = sbSQL.ToString()
        dr = cn.ExecuteSql()


        EOF = False

        If Not IsNothing(dr) Then
            If dr.Read() Then

                Do While Not EOF
                    Saldo += FuncDA.Sql2Vb(dr.Item("Saldo"), FlexType.Numerico)
                    If Not dr.Read() Then
                        EOF = True
                    End If
                Loop

                dr.Close()
            Else
                dr.Close()
                Return Nothing
            End If
        Else
            Return Nothing
        End If
        ' Zero or negative totals return False, so only an amount the customer still owes is
        ' reported.
        If Saldo > 0 Then
            ' Rounds through the SysFormatNumB text. For example, 1234.567 with "0.00" gives
            ' "1234.57", which converts back to 1234.57 for the Double.
            SaldoCC = Format(Saldo, SysFormatNumB)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a warning text when the customer's oldest open document is more days past due at
    ''' fecha than CtaCte.RetrasoCredito allows. It returns an empty result when nothing qualifies.
    ''' RetrasoCredito must be loaded first.
    ''' </summary>
    Public Function Check_retraso(ByVal ModoCtacte As String, ByVal auxcliente As Long, _
                                     ByVal Tipodocto As String, ByVal Numero As String, ByVal fecha As Date, ByVal MonedaBase As String, ByVal MonedaDocto As String, _
                                     ByVal FormatMonedaBase As String, ByVal fechacontab As Date) As String
        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder
        Dim Saldo As String
        Dim EOF As Boolean = False
        Dim ds As New DataSet
        EOF = False


        cn.Open(CtaCte.ConexionGL, Trans)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' Groups movements by document, keeps groups with a positive balance, and orders by the
        ' latest due date of each group. TOP 1 then keeps the document whose due date is earliest,
        ' so the loop below runs at most once.
        tSql = "SELECT top 1 m.tipo_documento, m.referencia, max(m.fechavcto) Fechavcto, " & _
                     "sum(m.debe_Origen-m.haber_origen) Saldo " & _
                     "FROM con_movcom m, con_ctacon c " & _
                    "WHERE  m.empresa='$EMPRESA$' and m.aux_valor$AUX$='$CONTABCTACTE$' " & _
                         "and m.estado in ('A', 'C') " & _
                         "and c.Tipo_Cuenta in ('AC', 'PA') " & _
                         "/*and (m.Proceso<>'APERTURA' or m.Proceso is null) " & _
                         "and c.ind_analisis='S' */ " & _
                         "and m.fecha >= '$FechaApContab$' and c.ind_analisis='S' " & _
                         "and m.empresa=c.empresa and m.cuenta=c.cuenta " & _
                         "and not (m.Tipo_Documento='$TIPODOCTO$' and '$REFERENCIA$' =  " & _
                         "(Select (case when  (isnumeric(t.seriedocto) = 0  " & _
                         "and coalesce(t.seriedocto,'') <> '' ) then m.referencia else ( case when len(m.referencia) < t.largonumero " & _
                         "then case when t.seriedocto = '0' then replicate( '0', t.largonumero-len(m.referencia) + t.largoserie) + m.referencia " & _
                         "else replicate( '0', t.largonumero-len(m.referencia)) + m.referencia end else m.referencia   end) end) as 'Referencia' " & _
                         "from tipodocumento t where t.tipodocto='$TIPODOCTO$' and t.empresa=m.empresa )) " & _
                     "GROUP BY m.tipo_documento, m.referencia /*, m.fechavcto */ HAVING sum(m.debe_origen-m.Haber_origen)>0 " & _
                     "ORDER BY 3"
        tSql = Replace(tSql, "$ROWNUM$", IIf("SQLSERVER" = "SQLSERVER", "", "RowNum=1 and"))

        tSql = Replace(tSql, "\", vbCrLf)
        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        tSql = Replace(tSql, "$AUX$", Format(auxcliente))
        tSql = Replace(tSql, "$CTACTE$", FuncDA.Vb2Sql(CtaCte.Id, FlexType.Texto))
        tSql = Replace(tSql, "$TIPOCTACTE$", FuncDA.Vb2Sql("Cliente", FlexType.Texto))
        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Vb2Sql(Tipodocto, FlexType.Texto))
        tSql = Replace(tSql, "$REFERENCIA$", FuncDA.Vb2Sql(Numero, FlexType.Texto))
        tSql = Replace(tSql, "$FechaApContab$", FuncDA.Vb2Sql(fechacontab, FlexType.Fecha))
        tSql = Replace(tSql, "$CONTABCTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))

        sbSQL.Append(tSql)

        cn.tSql = sbSQL.ToString()
        dr = cn.ExecuteSql()

        EOF = False
        If Not IsNothing(dr) Then
            If dr.Read() Then
                Do While Not EOF
                    ' Days from due date to fecha compared with the allowed delay. For example, a
                    ' due date 20 days before fecha and RetrasoCredito 15 give 20 > 15, so a
                    ' warning is built.
                    If DateDiff(DateInterval.Day, FuncDA.Sql2Vb(dr.Item("FechaVcto"), FlexType.Fecha), fecha) > CtaCte.RetrasoCredito Then

                        tSql = "Tiene documentos pendientes que exceden su máximo de $MORA$ días de retraso" & vbCrLf & _
                        "El más antiguo es $TIPODOCTO$ $REFERENCIA$ con vencimiento el $FECHAVCTO$ por $MONEDA$$SALDO$"
                        tSql = Replace(tSql, "$MORA$", Format(CtaCte.RetrasoCredito))
                        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Sql2Vb(dr.Item("tipo_documento"), FlexType.Texto))
                        tSql = Replace(tSql, "$REFERENCIA$", FuncDA.Sql2Vb(dr.Item("referencia"), FlexType.Texto))
                        tSql = Replace(tSql, "$FECHAVCTO$", Format(FuncDA.Sql2Vb(dr.Item("FechaVcto"), FlexType.Fecha), "SHORT DATE"))
                        ' The currency code is shown only when the document currency differs from
                        ' the base currency. The amount is always the base-currency balance.
                        tSql = Replace(tSql, "$MONEDA$", IIf(MonedaBase = MonedaDocto, "", MonedaBase & " "))
                        tSql = Replace(tSql, "$SALDO$", Format(FuncDA.Sql2Vb(dr.Item("Saldo"), FlexType.Numerico), FormatMonedaBase))

                        ' Messages are joined with a blank line between them. With the TOP 1 query
                        ' there is at most one message.
                        Saldo = Saldo & IIf(Len(Saldo) = 0, "", vbCrLf & vbCrLf) & tSql
                    End If
                    If Not dr.Read() Then
                        EOF = True
                    End If
                Loop

                dr.Close()
                ' When a row was read but was not overdue, Saldo was never assigned and Nothing is
                ' returned. VB string comparison treats that as equal to "".
                Return Saldo
            Else
                dr.Close()
                Return ""
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Puts an empty table with only the Empresa, Cuenta, Tipodocto, Doctos and the three Saldo
    ''' columns into ReturnDS. TOP 0 yields the column names with no rows, all typed as text.
    ''' </summary>
    Public Function LlenadoDTR()

        Dim cn As New VSQL
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder

        Dim EOF As Boolean = False
        Dim ds1 As New DataSet
        EOF = False

        cn.Open(CtaCte.ConexionGL, Nothing)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' Every column is a string literal, so even the count and amount columns are text in the
        ' resulting table.
        tSql = "select top 0 " & _
                "'' as 'Empresa', " & _
                "'' as 'Cuenta', " & _
                "'' as 'Tipodocto', " & _
                "'0' as 'Doctos', " & _
                "'0' as 'SaldoVencido', " & _
                "'0' as 'SaldoVencer', " & _
                "'0' as 'SaldoTotal'"

        sbSQL.Append(tSql)
        cn.tSql = sbSQL.ToString()
        ds1 = cn.GetDataSet()

        ReturnDS = ds1
        Return ReturnOk

    End Function

    ''' <summary>
    ''' Same TOP 0 technique as LlenadoDTR. It gives ReturnDS an empty table shaped for per-document
    ''' lines (account, document, due date, balance).
    ''' </summary>
    Public Function LlenadoDTD()

        Dim cn As New VSQL
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder

        Dim EOF As Boolean = False
        Dim ds1 As New DataSet
        EOF = False

        cn.Open(CtaCte.ConexionGL, Nothing)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        tSql = "select top 0 " & _
                "'' as 'Empresa', " & _
                "'' as  'idCtacte'," & _
                "'' as 'Cuenta', " & _
                "'' as 'Tipodocto', " & _
                "'' as 'NroDocto', " & _
                "'' as 'fechaVcto', " & _
                "'0' as 'Saldo'"

        sbSQL.Append(tSql)
        cn.tSql = sbSQL.ToString()
        ds1 = cn.GetDataSet()

        ReturnDS = ds1
        Return ReturnOk

    End Function

    ''' <summary>
    ''' Returns the accounts whose alias is listed under gen_tabcod type CTA_SALDOCLIENTE, as a
    ''' comma-separated list of quoted codes. It returns "" when none match or the query fails. It
    ''' uses the connection passed in rather than CtaCte.ConexionGL.
    ''' </summary>
    Public Function LoadCta_SaldoCliente(ByVal CONEXION As SqlClient.SqlConnection) As String
        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder
        Dim CtasSaldoC As String = ""
        Dim splitctas As String = ""
        Dim EOF As Boolean = False

        EOF = False

        cn.Open(CONEXION, Nothing)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        tSql = " select g.codigo, c.cuenta " & _
              "from gen_tabcod g, con_ctacon c  " & _
              "where g.empresa='$EMPRESA$' and g.tipo='CTA_SALDOCLIENTE'  and c.empresa=g.empresa " & _
              "and c.alias_cuenta=g.codigo"

        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))

        sbSQL.Append(tSql)
        cn.tSql = sbSQL.ToString()
        dr = cn.ExecuteSql()

        If Not IsNothing(dr) Then
            If dr.Read() Then
                Do While Not EOF
                    ' Each code is wrapped in quotes, and " , " is added only when another row
                    ' follows. For example, accounts 1101 and 1102 give " '1101' ,  '1102'".
                    CtasSaldoC = CtasSaldoC & " '" & FuncDA.Sql2Vb(dr.Item("cuenta"), FlexType.Texto) & "'"
                    If Not dr.Read() Then
                        EOF = True
                    Else
                        CtasSaldoC = CtasSaldoC & " , "
                    End If
                Loop
                dr.Close()

            Else
                dr.Close()
            End If
        End If

        Return CtasSaldoC
    End Function

    ''' <summary>
    ''' Returns how many days at fecha the earliest-due open document is past its due date. The
    ''' current document and movements with no due date or the '01/01/1900' due date are excluded.
    ''' It returns 0 when no such document exists.
    ''' </summary>
    Public Function LoadDiasMora(ByVal fechacontab As Date, ByVal tipodocto As String, ByVal numero As String, ByVal ModoCtacte As String, ByVal auxcliente As Long, ByVal fecha As Date) As Double

        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder
        Dim oper As String = ""
        Dim param As String = ""
        Dim EOF As Boolean = False
        Dim diasmora As Double
        EOF = False

        cn.Open(CtaCte.ConexionGL, Nothing)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' Uses min(FechaVcto) per document, where Check_retraso uses max. ORDER BY 3 with TOP 1
        ' picks the document whose earliest due date is oldest.
        tSql = "SELECT top 1 m.tipo_documento, m.referencia, min(m.FechaVcto) FechaVcto, " & _
                          "sum(m.debe_Origen-m.haber_origen) Saldo " & _
                          "FROM con_movcom m, con_ctacon c " & _
                          "WHERE m.empresa='$EMPRESA$' and m.aux_valor$AUX$='$CONTABCTACTE$' " & _
                            "and m.estado in ('A', 'C') " & _
                            "and c.Tipo_Cuenta in ('AC', 'PA')  " & _
                            "/* and (m.Proceso<>'APERTURA' or m.Proceso is null) and c.ind_analisis='S'*/  " & _
                            "and m.fecha >= '$FechaApContab$' and c.ind_analisis='S' and m.empresa=c.empresa " & _
                             "and m.cuenta=c.cuenta " & _
                             "and not (m.Tipo_Documento='$TIPODOCTO$' and m.Referencia='$REFERENCIA$') " & _
                             "and m.FechaVcto is not null and m.FechaVcto<>'01/01/1900' " & _
                             "GROUP BY m.tipo_documento, m.referencia " & _
                             "HAVING sum(m.debe_origen-m.Haber_origen)>0 ORDER BY 3"

        tSql = Replace(tSql, "$FechaApContab$", FuncDA.Vb2Sql(fechacontab, FlexType.Fecha))
        tSql = Replace(tSql, "$EMPRESA$", FuncDA.Vb2Sql(CtaCte.Empresa, FlexType.Texto))
        tSql = Replace(tSql, "$AUX$", Format(auxcliente))
        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Vb2Sql(tipodocto, FlexType.Texto))
        tSql = Replace(tSql, "$REFERENCIA$", FuncDA.Vb2Sql(numero, FlexType.Texto))
        tSql = Replace(tSql, "$CONTABCTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))
        tSql = Replace(tSql, "$EMPRESA$", CtaCte.Empresa)

        diasmora = 0
        sbSQL.Append(tSql)

        cn.tSql = sbSQL.ToString()
        dr = cn.ExecuteSql()


        EOF = False

        If Not IsNothing(dr) Then
            If dr.Read() Then

                ' The result is negative when the document is not yet due. For example, a due date
                ' 5 days after fecha gives -5.
                diasmora = DateDiff(DateInterval.Day, FuncDA.Sql2Vb(dr.Item("fechavcto"), FlexType.Fecha), fecha)
                dr.Close()
            Else
                dr.Close()
            End If
        End If

        ' Only the day count is returned. The document type, reference and balance of the row are
        ' not used.
        Return diasmora

    End Function

    ''' <summary>
    ''' Lists the customer's open items in ReturnDS as three UNIONed parts, tagged by Origen: 0 for
    ''' posted movements per account and document, 1 for documents not yet posted, and 2 for the
    ''' unassigned share of projected documents. The document Tipodocto/Numero is excluded from all
    ''' three. SumSaldo is not written.
    ''' </summary>
    Public Function Show_saldos(ByVal CodCliente As String, ByVal ModoCtacte As String, _
                                    ByVal auxcliente As Long, ByVal Tipodocto As String, ByVal Numero As String, ByRef SumSaldo As Double, _
                                    ByVal sCtaSaldoCliente As String, ByVal consolida As Boolean, ByVal FechaApContab As Date) As Char
        Dim cn As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New Text.StringBuilder
        Dim EOF As Boolean = False
        Dim ds As New DataSet
        EOF = False


        cn.Open(CtaCte.ConexionGL, Trans)
        cn.ClearParameter()

        sbSQL.Remove(0, sbSQL.Length)

        ' With auxcliente 0, or in mode "L" with no rut, the posted part is skipped. tSql is then
        ' still Nothing, and the += below starts the text from the Origen 1 part.
        If auxcliente = Nothing Then
        Else
            If ModoCtacte = "L" And Len(CtaCte.rut) = 0 Then

            Else
                ' The document type shows the Nemotecnico from gen_tabcod CON_TIPDOC when one
                ' exists. codlegal is '' so that the columns line up with the document parts,
                ' which put idctacte there.
                tSql = "SELECT 0 Origen, c.Descripcion Cuenta, COALESCE(td.Nemotecnico, m.Tipo_Documento) TipoDocto, " & _
                        "\m.Referencia Numero, max(m.FechaVcto) DFechaVcto, Min(m.Fecha) DFecha, " & _
                        "\sum(m.debe_Origen-m.haber_origen) Saldo, 0 PAsig, m.Empresa, '' as codlegal " & _
                        "\FROM con_ctacon c, con_movcom m left join  gen_tabcod td" & _
                        " \ on m.empresa= td.empresa and m.Tipo_Documento = td.codigo and 'CON_TIPDOC' =td.tipo" & _
                        "\WHERE  $ConsolidaC$ m.aux_valor$AUX$='$CONTABCTACTE$' " & _
                        "\and m.estado in ('A', 'C') and c.Tipo_Cuenta in ('AC', 'PA') " & _
                        "\--and (m.Proceso<>'APERTURA' or m.Proceso is null) and c.ind_analisis='S' " & _
                        "\and m.fecha >= '$FechaApContab$' and c.ind_analisis='S' " & _
                        "\and m.empresa=c.empresa and m.cuenta=c.cuenta " & _
                        "\"
                ' Limits the movements to the listed accounts. For example, "1101,1102" becomes
                ' c.cuenta in ('1101','1102'), so the list must be plain codes separated by
                ' commas.
                tSql &= IIf(sCtaSaldoCliente <> "", " and c.cuenta in ('" & Replace(Replace(sCtaSaldoCliente, "'", "''"), ",", "','") & "')", "")
                ' Same reference comparison as in Check_Credito. When t.largonumero is 6 and
                ' m.referencia is "123", it becomes "000123". If t.seriedocto is '0' and
                ' largoserie is 2, it gets 5 zeros instead. Only groups with a nonzero balance are
                ' kept, and the trailing UNION joins the document parts.
                tSql += " \and not (m.Tipo_Documento='$TIPODOCTO$' and '$REFERENCIA$' =  " & _
                        "\(Select (case when  (isnumeric(t.seriedocto) = 0  " & _
                        "\and coalesce(t.seriedocto,'') <> '' ) then m.referencia else ( case when len(m.referencia) < t.largonumero " & _
                        "\then case when t.seriedocto = '0' then replicate( '0', t.largonumero-len(m.referencia) + t.largoserie) + m.referencia " & _
                        "\else replicate( '0', t.largonumero-len(m.referencia)) + m.referencia end else m.referencia   end) end) as 'Referencia' " & _
                        "\from tipodocumento t where t.tipodocto='$TIPODOCTO$' and t.empresa=m.empresa )) " & _
                        "\GROUP BY c.Descripcion, COALESCE(td.Nemotecnico, m.Tipo_Documento), m.Referencia,m.Empresa " & _
                        " \HAVING sum(m.debe_Origen-m.haber_origen) <> 0 \UNION "
            End If

        End If

        ' Sums the payment line amounts of each document, or its total when there is no payment
        ' line, then applies FactorMonto. The group includes factormonto, so the multiplication
        ' applies to a single value per group.
        tSql += "SELECT 1 Origen, '(No Contabilizados)' Cuenta, d.TipoDocto, " & _
                "\d.Numero, d.FechaVcto DFechaVcto, d.Fecha DFecha, " & _
                "\sum((case when coalesce(p.monto,0)=0 then d.total else " & _
                "coalesce(p.monto,0)" & _
                " end)) " & _
                "*d.FactorMonto Saldo, 0 PAsig, d.Empresa ,d.idctacte codlegal " & _
                "\FROM Documento d $SWCODLEGALF$  left outer join documentop p on " & _
                "\d.empresa = p.empresa   and d.TipoDocto=p.TipoDocto and d.Correlativo=p.Correlativo " & _
                 "\ /*left outer join (Select * from gen_tabcod where tipo='gen_pagoventas' and empresa ='$EMPRESA$') cc on " & _
                "\p.empresa = cc.empresa /* and p.codigopago = cc.codigo */ */  " & _
                "\WHERE $Consolida$ $SWCODLEGALW$  " & _
                " d.TipoCtaCte='$TIPOCTACTE$' " & _
                "\and d.Centraliza='' and d.Aprobacion='S' and d.Vigencia<>'A' and d.FactorMonto<>0 and d.Total<>0 " & _
                "\and not (d.TipoDocto='$TIPODOCTO$' and d.Numero='$REFERENCIA$') " & _
                "\and coalesce(p.tipopago,'') <> 'T' /* and coalesce(cc.texto5,'') <> 'N' and p.codigopago = cc.codigo */"

        ' A payment line passes when it has no payment code, or when neither the current Empresa
        ' nor the line's Empresa gives that code a texto5. Otherwise, a line of the current
        ' Empresa passes unless texto5 is 'N'. A line of another Empresa is judged by the current
        ' Empresa's entry when one exists, and by its own Empresa's entry otherwise.
        tSql += "and ('S' =(select case when coalesce(p.codigopago,'')=''  or (coalesce((select  coalesce(texto5,'') " & _
                " codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas'  and codigo=p.codigopago),'')='' and " & _
                " coalesce((select  coalesce(texto5,'')  codigo from gen_tabcod where empresa=p.empresa and tipo='gen_pagoventas' " & _
                " and codigo=p.codigopago),'')='')  then 'S' else (select case when p.empresa='$EMPRESA$' " & _
                "\then (select case when coalesce(texto5,'')='N' then 'N' else 'S' end codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' " & _
                "\and codigo=p.codigopago) " & _
                 "\Else " & _
                 "\(select case when coalesce((select coalesce(codigo,'') codigo " & _
                 "from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' and codigo=p.codigopago),'') = '' " & _
                 "\then (select 'S' codigo from gen_tabcod where empresa=p.empresa and tipo='gen_pagoventas' and coalesce(texto5,'')<>'N' and codigo=p.codigopago) " & _
                 "\Else " & _
                 "\coalesce((select 'S' codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' and coalesce(texto5,'')<>'N' and codigo=p.codigopago),'') " & _
                 "\end) end ) end ) )  " & _
                 "\ "

        tSql += " /*and d.fecha >= '$FechaApContab$' */  group by d.TipoDocto, d.Numero, d.FechaVcto , d.Fecha,d.Empresa ,d.idctacte, d.factormonto \"

        ' Projected documents count only the share not yet assigned. For example, total 1000,
        ' factormontoProyectado 1 and PorcentajeAsignado 40 give 1000 × 0.6 = 600. Documents
        ' already 100% assigned are excluded.
        tSql += "UNION \" & _
                  "SELECT 2 Origen, '(Proyectados %)' Cuenta, d.TipoDocto, " & _
                  "\d.Numero, d.FechaVcto DFechaVcto, d.Fecha DFecha, " & _
                  "\ sum(" & _
                  "(case when coalesce(p.monto,0)=0 then d.total else " & _
                  "coalesce(p.monto,0)" & _
                  " end)" & _
                   ") * d.factormontoProyectado*(1-d.PorcentajeAsignado/100) Saldo , " & _
                    "d.PorcentajeAsignado PAsig, d.Empresa ,d.idctacte " & _
                "\FROM Documento d $SWCODLEGALF$  left outer join documentop p on " & _
                "\d.empresa = p.empresa   and d.TipoDocto=p.TipoDocto and d.Correlativo=p.Correlativo " & _
                 "\ /* left outer join (Select * from gen_tabcod where tipo='gen_pagoventas' and empresa ='$EMPRESA$') cc on " & _
                "\p.empresa = cc.empresa /* and p.codigopago = cc.codigo */  */ " & _
                "\WHERE  $Consolida$ $SWCODLEGALW$  d.TipoCtaCte='$TIPOCTACTE$' " & _
                "\and d.Centraliza='' and d.Aprobacion='S' and d.Vigencia='S' and d.FactorMontoProyectado<>0 and d.Total<>0 and d.PorcentajeAsignado<100 " & _
                "\and not (d.TipoDocto='$TIPODOCTO$' and d.Numero='$REFERENCIA$') " & _
                "\and coalesce(p.tipopago,'') <> 'T' /* and coalesce(cc.texto5,'') <> 'N' and p.codigopago = cc.codigo */ "

        tSql += "and ('S' =(select case when coalesce(p.codigopago,'')='' or (coalesce((select " & _
                " coalesce(texto5,'')  codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' " & _
                " and codigo=p.codigopago),'')='' and  coalesce((select  coalesce(texto5,'') " & _
                " codigo from gen_tabcod where empresa=p.empresa and tipo='gen_pagoventas' " & _
                " and codigo=p.codigopago),'')='')  then 'S' else (select case when p.empresa='$EMPRESA$' " & _
                "\then (select case when coalesce(texto5,'')='N' then 'N' else 'S' end codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' " & _
                "\and codigo=p.codigopago) " & _
                 "\Else " & _
                 "\(select case when coalesce((select coalesce(codigo,'') codigo " & _
                 "from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' and codigo=p.codigopago),'') = '' " & _
                 "\then (select 'S' codigo from gen_tabcod where empresa=p.empresa and tipo='gen_pagoventas' and coalesce(texto5,'')<>'N' and codigo=p.codigopago) " & _
                 "\Else " & _
                 "\coalesce((select 'S' codigo from gen_tabcod where empresa='$EMPRESA$' and tipo='gen_pagoventas' and coalesce(texto5,'')<>'N' and codigo=p.codigopago),'') " & _
                 "\end) end ) end ) )  " & _
                 "\ "

        ' Column 10 is codlegal and column 9 is Empresa. The sort therefore runs by codlegal,
        ' Origen, Cuenta, type and number, with Empresa first when consolidating.
        tSql += " /* and d.fecha >= '$FechaApContab$' */  " & _
                "group by d.TipoDocto, d.Numero, d.FechaVcto , d.Fecha,d.Empresa ,d.idctacte, d.factormontoProyectado,d.PorcentajeAsignado " & _
            "\ ORDER BY $ConsoOrder$ 10,1,2,3,4 " & _
            "\"

        ' Consolidating removes the Empresa filter from both the movement and the document parts,
        ' so rows of every Empresa are returned.
        If consolida Then
            tSql = Replace(tSql, "$ConsolidaC$", "")
            tSql = Replace(tSql, "$Consolida$", "")
            tSql = Replace(tSql, "$ConsoOrder$", "9,")

        Else
            tSql = Replace(tSql, "$ConsolidaC$", " m.empresa='$EMPRESA$' and ")
            tSql = Replace(tSql, "$Consolida$", " d.empresa='$EMPRESA$' and ")
            tSql = Replace(tSql, "$ConsoOrder$", "")

        End If


        ' Same switch as in Check_Credito. Mode "L" reaches documents through every account that
        ' shares the rut, and other modes filter on IdCtaCte.
        If ModoCtacte = "L" Then
            tSql = Replace(tSql, "$SWCODLEGALF$", " inner join " & _
                    "ctacte c on d.empresa = c.empresa and d.idctacte = c.ctacte " & " and d.tipoctacte = c.tipoctacte " & _
                    "and c.codlegal = '$CONTABCTACTE$' ")
            tSql = Replace(tSql, "$SWCODLEGALW$", "")

        Else
            tSql = Replace(tSql, "$SWCODLEGALF$", " ")
            tSql = Replace(tSql, "$SWCODLEGALW$", " IdCtaCte='$CTACTE$' " & _
                          "and ")
        End If

        ' Line breaks are inserted first, then values. $EMPRESA$ must be replaced after the
        ' consolidation step, because that step inserts new $EMPRESA$ markers.
        tSql = Replace(tSql, "\", vbCrLf)
        tSql = Replace(tSql, "$EMPRESA$", FuncDA.Vb2Sql(CtaCte.Empresa, FlexType.Texto))
        tSql = Replace(tSql, "$AUX$", Format(auxcliente))
        tSql = Replace(tSql, "$CTACTE$", FuncDA.Vb2Sql(CtaCte.Id, FlexType.Texto))
        tSql = Replace(tSql, "$TIPOCTACTE$", FuncDA.Vb2Sql("Cliente", FlexType.Texto))
        tSql = Replace(tSql, "$TIPODOCTO$", FuncDA.Vb2Sql(Tipodocto, FlexType.Texto))
        tSql = Replace(tSql, "$REFERENCIA$", FuncDA.Vb2Sql(Numero, FlexType.Texto))
        tSql = Replace(tSql, "$CONTABCTACTE$", FuncDA.Vb2Sql(IIf(ModoCtacte = "L", CtaCte.rut, CtaCte.Id), FlexType.Texto))
        tSql = Replace(tSql, "=(+)", "*=")
        tSql = Replace(tSql, "=[+]", "=")
        tSql = Replace(tSql, "$FechaApContab$", FuncDA.Vb2Sql(FechaApContab, FlexType.Fecha))
        sbSQL.Append(tSql)

        cn.tSql = sbSQL.ToString()
        ds = cn.GetDataSet()

        If Not IsNothing(ds) Then
            ' Tables(0) holds the combined rows. An empty result still leaves the empty dataset in
            ' ReturnDS, and only a Nothing dataset clears it.
            If ds.Tables(0).Rows.Count > 0 Then
                ReturnDS = ds
                Return ReturnOk
            Else
                ReturnDS = ds
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Reports whether the account has at least one row in relctacteprod for tipo "CLIENTE". The
    ''' filter uses CtaCte.Id and Empresa, not CodCliente. A failed query also returns False.
    ''' </summary>
    Public Function LoadProdCtaCte(ByVal CodCliente As String) As Boolean

        Dim ds As DataSet
        Dim CN As New VSQL
        Dim dr As SqlClient.SqlDataReader
        Dim tSql As String
        Dim sbSQL As New StringBuilder()

        ds = New DataSet
        CN.Open(CtaCte.ConexionGL, Trans)
        CN.ClearParameter()
        sbSQL.Remove(0, sbSQL.Length)

        ' The type is fixed to "CLIENTE" rather than read from CtaCte.
        tSql = " Select Producto from relctacteprod where empresa = '$EMPRESA$' and tipoCtacte = '$TIPOCTACTE$' and ctacte = '$CTACTE$' "

        tSql = Replace(tSql, "$TIPOCTACTE$", "CLIENTE")
        tSql = Replace(tSql, "$EMPRESA$", Replace(CtaCte.Empresa, "'", "''"))
        tSql = Replace(tSql, "$CTACTE$", Replace(CtaCte.Id, "'", "''"))


        sbSQL.Append(tSql)
        CN.tSql = sbSQL.ToString()
        dr = (CN.ExecuteSql())
        If Not IsNothing(dr) Then
            ' Only whether a first row exists matters. The Producto value is never read.
            If dr.Read() Then
                dr.Close()
                Return True

            Else
                dr.Close()
                Return False
            End If
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Copies each row of a Show_saldos-shaped table onto the item at the same position in
    ''' ColDoctos. The collection is 1-based, so row 1 goes to item 1. ColDoctos must already hold
    ''' at least as many items as the table has rows.
    ''' </summary>
    Public Sub CargarColeccionPendientes(ByVal ds As DataSet, ByRef ColDoctos As Microsoft.VisualBasic.Collection)
        Dim dr As DataRow
        Dim dt As DataTable
        Dim i As Integer = 1

        dt = ds.Tables(0)

        If dt.Rows.Count > 0 Then

            ' The column names read here are the aliases produced by Show_saldos (Origen, Cuenta,
            ' TipoDocto, Numero, DFecha, DFechaVcto, Saldo, PAsig, Empresa, codlegal).
            For Each dr In dt.Rows
                ' Items are fetched by position, not by key, so the row order of the table decides
                ' which item each row fills.
                Pend = ColDoctos(i)

                Pend.Codlegal = FuncDA.Sql2Vb(dr.Item("CodLegal"), FlexType.Texto)
                Pend.Cuenta = FuncDA.Sql2Vb(dr.Item("cuenta"), FlexType.Texto)
                Pend.Empresa = FuncDA.Sql2Vb(dr.Item("Empresa"), FlexType.Texto)
                Pend.Fecha = FuncDA.Sql2Vb(dr.Item("dFecha"), FlexType.Fecha)
                Pend.fechaVcto = FuncDA.Sql2Vb(dr.Item("dFechavcto"), FlexType.Fecha)
                Pend.Numero = FuncDA.Sql2Vb(dr.Item("Numero"), FlexType.Texto)
                Pend.Origen = FuncDA.Sql2Vb(dr.Item("origen"), FlexType.Numerico)
                Pend.Pasig = FuncDA.Sql2Vb(dr.Item("Pasig"), FlexType.Numerico)
                Pend.Saldo = FuncDA.Sql2Vb(dr.Item("saldo"), FlexType.Numerico)
                Pend.TipoDocto = FuncDA.Sql2Vb(dr.Item("TipoDOcto"), FlexType.Texto)

                i += 1

            Next

        End If

    End Sub

End Class
