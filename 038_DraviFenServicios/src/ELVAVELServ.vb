' Signs a program in to the ERP through the Flex32 security component, keeps the company, user and
' connection data that result, and runs report queries against SQL Server. ElvavelConexion.Logon
' must run first. It reads the RDO connection's connect string and rewrites it into an
' ADO.NET-style string and an ODBC-style report string. ConsultaReporte works from connection
' strings and from its public oDocumento, oParametros and oLogin fields, which the caller sets
' before building the receipt report. Both report methods pass their SQL to one shared
' welreLix.elvavelCommonReport instance and map its one-character result onto 1 (done), 0 (no
' rows) or 2.
Option Strict Off
Option Explicit On
Imports Flex32
Imports RDO
Imports CtrlFlex
Imports System.Data.SqlClient
Imports System.IO
Imports ElvavelPAccesoDatos


''' <summary>
''' Holds the session data produced by Logon and exposes it through untyped (Object) properties that
''' read and write the private fields directly.
''' </summary>
Public Class ElvavelConexion

    ''' <summary>
    ''' Created with the instance and used by Logon, which sets it to Nothing once sign-in succeeds,
    ''' so a second Logon on the same instance finds no security object.
    ''' </summary>
    Public oFlex32 As Flex32.Security = New Flex32.SecurityClass
    Dim CodEmpresa, CodUsuario, NomEmpresa As String
    ''' <summary>
    ''' sConexion first receives the raw RDO connect string, which Logon then overwrites with the
    ''' rebuilt ADO.NET form; sConexionReport receives the ODBC form.
    ''' </summary>
    Dim sConexion, sConexionReport As String
    Dim oConRDO As RDO.rdoConnection

    ''' <summary>
    ''' oConRDO must not be Nothing here, otherwise Close raises a NullReferenceException.
    ''' </summary>
    Public Sub Dispose()
        oFlex32 = Nothing

        oConRDO.Close()
        oConRDO = Nothing
    End Sub


    ''' <summary>
    ''' Returns 2 with Mensaje filled when Flex32 reports code 2, and 1 whenever the method runs to
    ''' the end; any exception is passed on to the caller without a message.
    ''' </summary>
    Function Logon(ByVal SistemaERP As String, ByVal CodigoPrograma As String, ByVal VersionPrograma As String, ByRef Mensaje As String) As Long

        Try

            Dim oFlex As New CtrlFlex.CtrlFlexControlClass
            Dim sToken As String
            sToken = ""

            Dim LoginServer As String = ""
            Dim LoginBaseDedatos As String = ""
            Dim LoginUsuariodB As String = ""
            Dim LoginPwd As String = ""

            Dim LoginDriver = ""
            Dim LoginNomApp As String = ""
            Dim LoginNomEstacion As String = ""
            Mensaje = ""
            Dim SearchString As String
            Dim Caracter As String

            With oFlex32
                ' The token comes from the CtrlFlex control, while the empty sToken is what gets
                ' passed to Flex32's Logon call below.
                .token = oFlex.GetToken
                ' Codes 0 and 1 have empty branches and, like any unlisted code, continue into the
                ' success path; only 2 stops the sign-in.
                Select Case .Logon(oConRDO, SistemaERP, CodigoPrograma, VersionPrograma, sToken)
                    Case 0
                    Case 1
                    Case 2
                        Mensaje = "Imposible establecer conexion con Raltaren ERP"
                        Return 2
                End Select
                CodEmpresa = .empresa
                CodUsuario = .Usuario
                NomEmpresa = .NombreEmpresa
                ' oConRDO must refer to a connection by this point, either set beforehand through
                ' ConexionRDO or by the Logon call, because its Connect string is the source for
                ' both rebuilt strings.
                sConexion = oConRDO.Connect
            End With

            'Find the instance 
            Dim s() As String
            ' At this point StringConexion returns the raw connect string just stored in
            ' sConexion; each ';'-separated segment is then tested for a key name.
            s = Split(StringConexion, ";")

            For Each SearchString In s
                Caracter = SearchString
                ' The key tests are case-sensitive substring searches anywhere in the segment.
                ' They are tried in the order SERVER, UID, PWD, DATABASE, DRIVER, APP, WSID, and
                ' only the first match is used. A key that is never found leaves its variable as
                ' an empty string.
                If Caracter.IndexOf("SERVER") >= 0 Then
                    ' IndexOf is zero-based and Mid$ one-based, so +2 starts just after the '='.
                    ' Example: for "SERVER=srv01", IndexOf("=") is 6, Mid$ starts at position 8
                    ' and yields "srv01". A segment without '=' gives -1 + 2 = 1, so the whole
                    ' segment is kept.
                    LoginServer = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("UID") >= 0 Then
                    LoginUsuariodB = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("PWD") >= 0 Then
                    LoginPwd = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("DATABASE") >= 0 Then
                    LoginBaseDedatos = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("DRIVER") >= 0 Then
                    LoginDriver = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("APP") >= 0 Then
                    LoginNomApp = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                ElseIf Caracter.IndexOf("WSID") >= 0 Then
                    LoginNomEstacion = Mid$(Caracter, (Caracter.IndexOf("=") + 2))
                End If
            Next SearchString

            ' Overwrites the raw connect string with a SqlClient-style string that carries only
            ' the server, database, user and password.
            StringConexion = "Server=" & LoginServer & ";Database=" & LoginBaseDedatos & ";uid=" & LoginUsuariodB & ";pwd=" & LoginPwd & ";"
            ' The report string keeps the ODBC key names and adds the driver, application and
            ' workstation values parsed above.
            StrConexionReport = "DRIVER=" & LoginDriver & ";SERVER=" & LoginServer & ";UID=" & LoginUsuariodB & ";PWD=" & LoginPwd & ";APP=" & LoginNomApp & ";WSID=" & LoginNomEstacion & ";DATABASE=" & LoginBaseDedatos


            oFlex = Nothing

            Logon = 1

            oFlex32 = Nothing

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' With Option Strict Off, a value assigned through these Object-typed setters is converted
    ''' implicitly into the String field.
    ''' </summary>
    Public Property CodigoEmpresa() As Object
        Get
            CodigoEmpresa = CodEmpresa
        End Get
        Set(ByVal value As Object)
            CodEmpresa = value
        End Set
    End Property

    Public Property CodigoUsuario() As Object
        Get
            CodigoUsuario = CodUsuario
        End Get
        Set(ByVal value As Object)
            CodUsuario = value
        End Set
    End Property

    Public Property NombreEmpresa() As Object
        Get
            NombreEmpresa = NomEmpresa
        End Get
        Set(ByVal value As Object)
            NomEmpresa = value
        End Set
    End Property

    Public Property StringConexion() As Object
        Get
            StringConexion = sConexion
        End Get
        Set(ByVal value As Object)
            sConexion = value
        End Set
    End Property

    Public Property StrConexionReport() As Object
        Get
            StrConexionReport = sConexionReport
        End Get
        Set(ByVal value As Object)
            sConexionReport = value
        End Set
    End Property

    Public Property ConexionRDO() As Object
        Get
            ConexionRDO = oConRDO
        End Get
        Set(ByVal value As Object)
            oConRDO = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the query timeout of the current RDO connection, so oConRDO must be set.
    ''' </summary>
    ReadOnly Property TimeOut() As Long
        Get
            TimeOut = oConRDO.QueryTimeout
        End Get
    End Property


End Class

''' <summary>
''' Callers assign the public fields before use: CRProcessReportRecepcion reads oDocumento and
''' oParametros, and SQLUnBoundReport reads oLogin.
''' </summary>
Public Class ConsultaReporte

    ''' <summary>
    ''' Nothing in this class assigns gTimeOut, so it keeps its default of 0 when passed to
    ''' AccesoDatos.SQL.
    ''' </summary>
    Dim gTimeOut As Integer
    Public oDocumento As Comercial.TDocumento
    Public oParametros As ParametrosST
    Public oLogin As ElvavelConexion

    ''' <summary>
    ''' One report object serves both CR methods. Each call overwrites the properties it sets, and a
    ''' property that a method doesn't set, such as Sql_Ubound in CRProcessReportRendimiento, is not
    ''' reset by that method.
    ''' </summary>
    Dim DataAccessReport As New welreLix.elvavelCommonReport

''' <summary>
''' Runs SP_InformeRendimientos with thirteen quoted text arguments and reads the MENSAJEERROR
''' column of its first row. It returns 1 when that text is empty and 2 when it holds an error,
''' which comes back in Mensaje. It returns 0 when no row comes back. Any exception gives 2 with the
''' exception text, including the one raised when CStr meets a NULL MENSAJEERROR.
''' </summary>
Public Function Ejecuta_SP_InformeRendimientos(ByRef Mensaje As String, ByVal StrConex As String, _
                                               ByVal Emp As String, ByVal Docto As String, _
                                               ByVal CliIni As String, ByVal CliFin As String, _
                                               ByVal NumIni As String, ByVal NumFin As String, _
                                               ByVal FecIni As String, ByVal FecFin As String, _
                                               ByVal MecIni As String, ByVal MecFin As String, _
                                               ByVal ProIni As String, ByVal ProFin As String, _
                                               ByVal Local As String) As Long

    Dim Resultado As Results
    Dim DR As SqlDataReader = Nothing
    Dim oSQL As AccesoDatos.SQL
    Dim CadenaSQL As String

    'llamada al sp

    Try
        Mensaje = ""

        ' Every placeholder sits inside single quotes and each value has its quotes doubled, so
        ' Emp = A'B becomes 'A''B' and stays one string literal.
        CadenaSQL = "SP_InformeRendimientos '$EMPRESA$', '$DOCTO$', '$CLI_INI$', '$CLI_FIN$', '$NUM_INI$', '$NUM_FIN$', '$FEC_INI$', '$FEC_FIN$', '$MEC_INI$', '$MEC_FIN$', '$PRO_INI$', '$PRO_FIN$', '$LOCAL$'"
        CadenaSQL = CadenaSQL.Replace("$EMPRESA$", Replace(Emp, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$DOCTO$", Replace(Docto, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$CLI_INI$", Replace(CliIni, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$CLI_FIN$", Replace(CliFin, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$NUM_INI$", Replace(NumIni, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$NUM_FIN$", Replace(NumFin, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$FEC_INI$", Replace(FecIni, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$FEC_FIN$", Replace(FecFin, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$MEC_INI$", Replace(MecIni, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$MEC_FIN$", Replace(MecFin, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$PRO_INI$", Replace(ProIni, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$PRO_FIN$", Replace(ProFin, "'", "''"))
        CadenaSQL = CadenaSQL.Replace("$LOCAL$", Replace(Local, "'", "''"))

        oSQL = New AccesoDatos.SQL(gTimeOut)
        oSQL.ConnectionOpen(StrConex)
        Resultado = oSQL.Read(CadenaSQL, DR)

        ' Only the first row is examined; any further rows or result sets are ignored.
        If DR.Read Then
            Mensaje = CStr(DR.Item("MENSAJEERROR"))
            If Mensaje = "" Then
                Return 1
            Else
                Return 2
            End If
        Else
            Return 0
        End If
    Catch ex As Exception
        ' The exception text replaces any message already read from the procedure.
        Mensaje = ex.Message
        Return 2
    End Try

End Function

''' <summary>
''' Reports from the InformeTemporal table as it stands when the call runs. The report object's code
''' "1", "0" or "2" becomes 1, 0 or 2. Any other code, or an exception (shown in a message box and
''' not passed on), ends the function with the Long default 0, the same value as "no rows".
''' </summary>
Public Function CRProcessReportRendimiento(ByVal ConexionGL As SqlConnection, ByVal StrConexionReport As String, ByVal empresa As String, ByVal Path As String, ByRef Report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ParamDec(,) As Integer, ByVal MaxDec As Integer) As Long
    Dim DB As New welreLix.VSQL
    Dim dsReporte As New DataSet
    Dim pDBCmd As New SqlCommand
    Dim SQFIn As String
    Dim ReturnCode As Char
    'SQ - Si es en Fox
    Dim SQ As New System.Text.StringBuilder

    Try
        ' DB is opened on ConexionGL and its parameters are cleared, while the report object
        ' receives ConexionGL separately below.
        DB.Open(ConexionGL, Nothing)
        DB.ClearParameter()

        'SQI - Si es en Fox - consulta el Contenido del Insert
        SQ.Remove(0, SQ.Length)

        'SQI = Armo el Sql Select - Informe()
        SQFIn = "select * from InformeTemporal"

        With DataAccessReport
            .Sql_Report = SQFIn
            .Path = Path
            .ConexionGL = ConexionGL
            .StrConexionODBC = StrConexionReport
            .ParamDec = ParamDec
            .MaxDec = MaxDec
            .Empresa = empresa
        End With

        ReturnCode = DataAccessReport.CR_ProcessReport(Report)

        ' The Char code is compared with one-character strings, a conversion Option Strict Off
        ' allows.
        Select Case ReturnCode
            Case "1" 'Procesó hasta el final
                Return 1
            Case "0" 'No hay filas que mostrar
                Return 0
            Case "2"
                Return 2
        End Select

    Catch e As Exception
        MsgBox(" Error :" & e.Message)
    End Try

End Function


''' <summary>
''' Builds the SQL for one receipt document from the empresa argument and oDocumento's type and
''' correlativo, adds a company-header query from SQLUnBoundReport, and runs the shared report
''' object. oDocumento must have at least one detail and oParametros must be set. Exceptions are
''' rethrown to the caller, and unknown result codes fall through to return 0.
''' </summary>
Public Function CRProcessReportRecepcion(ByVal ConexionGL As SqlConnection, ByVal StrConexionReport As String, ByVal empresa As String, ByVal Path As String, ByRef Report As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ParamDec(,) As Integer, ByVal MaxDec As Integer) As Long
    Dim DB As New welreLix.VSQL
    Dim dsReporte As New DataSet
    Dim pDBCmd As New SqlCommand
    Dim SQFIn As String
    Dim ReturnCode As Char
    Dim SQL_Ubound As String

    'SQ - Si es en Fox
    Dim SQ As New System.Text.StringBuilder

    Try

        DB.Open(ConexionGL, Nothing)
        DB.ClearParameter()

        'SQI - Si es en Fox - consulta el Contenido del Insert
        SQ.Remove(0, SQ.Length)

        'SQI = Armo el Sql Select - Informe()
        SQFIn = "select d.EMPRESA 'DOC.EMPRESA', d.TIPODOCTO 'DOC.TIPODOCTO', d.CORRELATIVO 'DOC.CORRELATIVO', d.NUMERO 'DOC.NUMERO',@\" _
              & "       d.fecha 'DOC.FECHARECEPCION', d.BODEGA 'DOC.BODEGA', d.LOCAL 'DOC.LOCAL', d.glosa+' '+d.Comentario1+' '+d.Comentario2+' '+d.Comentario3+' '+d.Comentario4 'DOC.COMENTARIOVEHICULO',@\" _
              & "       d.idctacte 'DOC.IDCTACTE', $ENTREGADOPOR$ 'DOC.ENTREGADOPOR', $ADICIONAL1$ 'DOC.ADICIONAL1', $ADICIONAL2$ 'DOC.ADICIONAL2', $ADICIONAL3$ 'DOC.ADICIONAL3',@\" _
              & "       dd.producto 'DET.PRODUCTO', dd.serie 'DET.PATENTE', dd.comentario 'DET.ESTADO',@\" _
              & "       c.CodLegal 'CTA.RUT', c.RAZONSOCIAL 'CTA.RAZONSOCIAL', c.DIRECCION 'CTA.DIRECCION', c.TELEFONO 'CTA.TELEFONO', c.EMAIL 'CTA.EMAIL',@\" _
              & "       p.glosa 'PROD.GLOSA', '$MARCA$' 'PROD.MARCA', '$MODELO$' 'PROD.MODELO',@\" _
              & "       a.ACCESORIO 'PST.ACCESORIO', '$TIT.ENT$' 'TIT.ENTREGADOPOR', '$TIT.AD1$' 'TIT.ADICIONAL1', '$TIT.AD2$' 'TIT.ADICIONAL2', '$TIT.AD3$' 'TIT.ADICIONAL3', '$PATENTE$' 'TIT.PATENTE', $HORAINGRESO$ 'DOC.HORAINGRESO', @\" _
              & "       dd.$AnalisisDetalle$ 'PROD.AnalisisDetalle', '$TIT.AnalisisDetalle$' as 'TIT.AnalisisDetalle' from documento d @\" _
              & "     LEFT JOIN documentod dd ON d.empresa=dd.empresa and d.tipodocto=dd.tipodocto and d.correlativo=dd.correlativo@\" _
              & "     LEFT JOIN pe_st_accesorios a ON d.empresa=a.empresa and d.correlativo=a.correlativo@\" _
              & "     LEFT JOIN ctacte c ON d.empresa=c.empresa and d.idctacte=c.ctacte and d.tipoctacte=c.tipoctacte@\" _
              & "     LEFT JOIN producto p ON d.empresa=p.empresa and dd.producto=p.producto@\" _
              & "where d.empresa='$EMPRESA$' and d.tipodocto='$TIPODOCTO$' and d.correlativo=$CORRELATIVO$"


        ' The template marks line breaks with @\. Placeholders quoted in the template receive
        ' quote-doubled values and become literals. Unquoted ones ($ENTREGADOPOR$, $ADICIONAL1$ to
        ' $ADICIONAL3$, $HORAINGRESO$, $AnalisisDetalle$, $CORRELATIVO$) are pasted in as SQL
        ' text. Their values must therefore be valid SQL expressions, and for dd.$AnalisisDetalle$
        ' a column name of documentod.
        SQFIn = Replace(SQFIn, "$EMPRESA$", Replace(empresa, "'", "''"))
        SQFIn = Replace(SQFIn, "$TIPODOCTO$", Replace(oDocumento.TipoDocto, "'", "''"))
        ' Correlativo is inserted without quotes, so it must be numeric text for
        ' d.correlativo=$CORRELATIVO$ to parse.
        SQFIn = Replace(SQFIn, "$CORRELATIVO$", oDocumento.Correlativo)
        ' Brand and model come from the first detail line's product, using the text-value index
        ' held in Marca.Valor1 and Modelo.Valor1.
        SQFIn = Replace(SQFIn, "$MARCA$", Replace(oDocumento.Details(1).Producto.TextValue(CInt(oParametros.Marca.Valor1)), "'", "''"))
        SQFIn = Replace(SQFIn, "$MODELO$", Replace(oDocumento.Details(1).Producto.TextValue(CInt(oParametros.Modelo.Valor1)), "'", "''"))
        SQFIn = Replace(SQFIn, "$ENTREGADOPOR$", oParametros.EntregadoPor.Texto)
        SQFIn = Replace(SQFIn, "$ADICIONAL1$", oParametros.AnalisisE1.Texto)
        SQFIn = Replace(SQFIn, "$ADICIONAL2$", oParametros.AnalisisE2.Texto)
        SQFIn = Replace(SQFIn, "$ADICIONAL3$", oParametros.AnalisisE3.Texto)
        SQFIn = Replace(SQFIn, "$TIT.ENT$", Replace(oParametros.EntregadoPor.Texto1, "'", "''"))
        SQFIn = Replace(SQFIn, "$TIT.AD1$", Replace(oParametros.AnalisisE1.Texto1, "'", "''"))
        SQFIn = Replace(SQFIn, "$TIT.AD2$", Replace(oParametros.AnalisisE2.Texto1, "'", "''"))
        SQFIn = Replace(SQFIn, "$TIT.AD3$", Replace(oParametros.AnalisisE3.Texto1, "'", "''"))
        SQFIn = Replace(SQFIn, "$PATENTE$", Replace(oParametros.TituloSerie.Texto, "'", "''"))
        SQFIn = Replace(SQFIn, "$HORAINGRESO$", oParametros.HoraIngreso.Texto)
        SQFIn = Replace(SQFIn, "$AnalisisDetalle$", oParametros.AnalisisAdicional.Texto)
        SQFIn = Replace(SQFIn, "$TIT.AnalisisDetalle$", Replace(oParametros.AnalisisAdicional.Descripcion, "'", "''"))
        ' With the line breaks restored, the query is complete. Accessories join on company and
        ' correlativo only, independently of the detail lines, so 2 detail lines and 3 accessories
        ' yield 2 × 3 = 6 rows. The LEFT JOINs keep the header row even when there are no details
        ' or accessories. Under SQL Server's default null handling, a NULL in any of the five
        ' comment columns makes DOC.COMENTARIOVEHICULO NULL.
        SQFIn = Replace(SQFIn, "@\", vbCrLf)

        ' The header query is built for the same company and travels to the report object as
        ' Sql_Ubound, alongside the main query.
        SQL_Ubound = SQLUnBoundReport(empresa)

        With DataAccessReport
            .Sql_Report = SQFIn
            .Sql_Ubound = SQL_Ubound
            .Path = Path
            .ConexionGL = ConexionGL
            .StrConexionODBC = StrConexionReport
            .ParamDec = ParamDec
            .MaxDec = MaxDec
            .Empresa = empresa
        End With

        ReturnCode = DataAccessReport.CR_ProcessReport(Report)

        Select Case ReturnCode
            Case "1" 'Procesó hasta el final
                Return 1
            Case "0" 'No hay filas que mostrar
                Return 0
            Case "2"
                Return 2
        End Select

    Catch e As Exception
        ' Passes the original exception to the caller without a message box.
        Throw
    End Try

End Function

''' <summary>
''' Returns, without running it, a query for company settings from GEN_TABCOD (TIPO
''' 'CONFIG.EMPRESA') plus the user code from oLogin, which must be set. Each derived table T01 to
''' T09 produces one value in one row. The comma-separated FROM list cross-joins these single-row
''' tables, so the result is exactly one row.
''' </summary>
Public Function SQLUnBoundReport(ByVal Empresa As String) As String
    Dim CadenaTitulo As String = "EJEMPLO DE TITULO"
    Dim CadenaSQL As String

    CadenaSQL = "Select "
    CadenaSQL = CadenaSQL + "T01.TEXTO as CfgEmpresa,"
    CadenaSQL = CadenaSQL + "T02.TEXTO as CfgDireccion,"
    CadenaSQL = CadenaSQL + "T03.TEXTO as CfgComuna,"
    CadenaSQL = CadenaSQL + "T04.TEXTO as CfgCiudad,"
    CadenaSQL = CadenaSQL + "T06.TEXTO as CfgCodigoLegal,"
    CadenaSQL = CadenaSQL + "T07.TEXTO as CfgGiro,"
    CadenaSQL = CadenaSQL + "T08.TEXTO as CfgRutRepLegal,"
    CadenaSQL = CadenaSQL + "T09.TEXTO as CfgRepLegal, "
    ' The user code is embedded as a quoted literal with its quotes doubled.
    CadenaSQL = CadenaSQL + "'" & Replace(CStr(oLogin.CodigoUsuario), "'", "''") & "' as CfgUsuario "
    CadenaSQL = CadenaSQL + "FROM "
    ' CASE WHEN NOT EXISTS yields '' when the setting row is missing; for example, no DIRECCION
    ' row gives CfgDireccion = ''. If a code matched more than one row, the scalar subquery would
    ' raise an error, so each code must appear at most once per company.
    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='RAZON') " & _
                                  "      THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='RAZON') " & _
                                  "      END TEXTO) T01,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='DIRECCION') " & _
                                  "  THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='DIRECCION') " & _
                                  "  END TEXTO) T02,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='COMUNA') " & _
                                      "     THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='COMUNA') " & _
                                      "     END TEXTO) T03,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CIUDAD') " & _
                                      "     THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CIUDAD') " & _
                                      "     END TEXTO) T04,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='FONO') " & _
                                      "       THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='FONO') " & _
                                      "       END TEXTO) T05,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGAL') " & _
                                      "   THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGAL') " & _
                                      "   END TEXTO) T06,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='GIRO') " & _
                                      "       THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='GIRO') " & _
                                      "       END TEXTO) T07,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGALREP') " & _
                                      "THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='CODLEGALREP') " & _
                                      "END TEXTO) T08,"

    CadenaSQL = CadenaSQL + "(SELECT CASE WHEN NOT EXISTS (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='REPLEGAL') " & _
                                      "   THEN '' ELSE (SELECT TEXTO FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO='CONFIG.EMPRESA' AND CODIGO='REPLEGAL') " & _
                                      "   END TEXTO) T09"

    ' A single Replace fills every $EMPRESA$ marker with the quote-doubled company code.
    CadenaSQL = Replace(CadenaSQL, "$EMPRESA$", Replace(Empresa, "'", "''"))

    Return CadenaSQL

End Function

End Class
