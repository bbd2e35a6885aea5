Option Compare Text

Imports System.Data.SqlClient

Imports elvavelParamGeneralesComercialCE
Imports System.Text


''' <summary>
''' Data-access class for the commercial module's general parameters. Most Load* functions run one
''' query on ConexionGL, leave the result in ReturnDS and return one of three Char codes. The
''' matching CargarColeccion* routine then copies each row onto objects already held in a collection
''' of ParamGeneralesComercialERP and re-adds them under a lookup key. Other loaders write straight
''' into properties, an IStock or ByRef arguments. Option Compare Text makes string comparisons,
''' Select Case, InStr and Replace ignore case, so a Replace of $Empresa$ also fills $EMPRESA$.
''' </summary>
Public Class elvavelDA_ParamGeneralesComercial
    ''' <summary>
    ''' Target object holding the company code (Empresa), the connection (ConexionGL), the EsSap and
    ''' BDSap switches and every collection and grid the loaders fill. It must be set before any
    ''' method runs, since each one reads ConexionGL and Empresa from it.
    ''' </summary>
    Public ParamGeneralesComercialERP As IParamGeneralComercial
    ''' <summary>
    ''' Scratch references reused by the CargarColeccion* routines. Each one points at the
    ''' collection item being filled and, after a call, at the item of the last row.
    ''' </summary>
    Public ParametroImpuesto As IParamImpuestos
    Public ParametroMoneda As IParamMonedas
    Public ParametroPeriodos As IPeriodos
    Public ParametrosPagos As ICondPagoVentas
    Public ParametroVigencia As IVigenciaImpuestos
    Public ParametroBanco As IGeneral
    Public ParametroVend As IGeneral
    Public ParametroBodega As IGeneral
    Public ParametroUbicacion As IGeneral
    Public ParametroViaPago As IGeneral
    Public ParametroLP As IListasdePrecio
    Public ParametrosTabDoc As ITabCod
    ''' <summary>
    ''' Shared output of the dataset loaders: a DataSet when the query ran (possibly with zero
    ''' rows), or Nothing on failure. Each loader overwrites it, so a caller must pass it to the
    ''' matching CargarColeccion* routine before calling another loader.
    ''' </summary>
    Public ReturnDS As DataSet
    ''' <summary>
    ''' Transaction passed to VSQL.Open by most methods; LoadClisBloqueado and LoadPermisoReemision
    ''' pass Nothing instead.
    ''' </summary>
    Private Trans As SqlTransaction
    ''' <summary>
    ''' Status codes returned by the Load* functions: "0" when the query ran but found nothing, "1"
    ''' on success, "2" when VSQL gave back no result.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"
    ''' <summary>
    ''' Set by VerificarDoctoPendiente; the Boolean assigned there becomes the string "True" or
    ''' "False".
    ''' </summary>
    Public VerifOK As String
    ''' <summary>
    ''' Chooses the open-line test in LoadDocumentosPendientes and VerificarDoctoPendiente. False
    ''' compares assigned quantity with quantity; True compares assigned amount with subtotal.
    ''' </summary>
    Public DSimple As Boolean
    ''' <summary>
    ''' Supplies the Vb2Sql and Sql2Vb conversions applied to every value sent to or read from the
    ''' database, each one chosen by an eTipoDato.
    ''' </summary>
    Public FunGeneral As New ElvavelGeneral

    ''' <summary>
    ''' Loads the company's Config.periodo rows whose Texto1 has 'S' as its second character,
    ''' ordered by Codigo, into ReturnDS.
    ''' </summary>
    Public Function LoadPeriodos() As Char


        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        ' Each call builds its own VSQL on the shared connection and transaction; ClearParameter
        ' and emptying the builder make the command start blank.
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " select codigo,nemotecnico,descripcion " &
            "   from  gen_tabcod where empresa=@empresa and tipo='Config.periodo' and substring(Texto1,2,1) = 'S' order by Codigo"
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        ' Here the company code is bound as a parameter, while several later loaders insert it
        ' into the SQL text through a marker instead.
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                ' An empty table is still left in ReturnDS, so callers can tell "no rows"
                ' (ReturnVac) from a failed query (ReturnErr, with ReturnDS set to Nothing). The
                ' other dataset loaders end with this same three-way check.
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function
    ''' <summary>
    ''' Copies each row's CODIGO onto the existing Periodos item at position i, keys it as "K" plus
    ''' the code (code 3 gives "K3") and appends it again. The original entries are then removed, so
    ''' the collection ends with the same objects under keys. The collection must already hold one
    ''' item per row, or Item(i) fails. No key may already exist, because every Add runs before the
    ''' old entries go and a repeated key makes Add throw.
    ''' </summary>
    Public Sub CargarColeccionPeriodos(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ' Item(i) reads from the original entries. Appended ones sit after them, so positions
            ' 1 to n stay untouched during the loop as long as the collection started with n or
            ' more items.
            ParametroPeriodos = ParamGeneralesComercialERP.Periodos.Item(i)

            ParametroPeriodos.Periodo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroPeriodos.Clave = "K" & ParametroPeriodos.Periodo
            i = i + 1

            ParamGeneralesComercialERP.Periodos.Add(ParametroPeriodos, ParametroPeriodos.Clave)

        Next

        ' Removing position 1 once per row drops the first n entries, which are the originals the
        ' loop copied. Any further original entries stay, ahead of the re-added ones.
        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Periodos.Remove(1)
        Next


    End Sub

    ''' <summary>
    ''' Loads the company's GEN_MONEDA rows with parity, decimal places, price decimals, donation
    ''' unit and parity bounds, aliased to the column names CargarColeccionMonedas reads.
    ''' </summary>
    Public Function LoadMonedas() As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " select codigo, valor1 Paridad ,valor2 decim, valor3 DecimPrecio, Valor5 UnidadDonacion, texto4 ParidadMin, texto5 ParidadMax  " &
            " from  gen_tabcod where empresa=@empresa and tipo='GEN_MONEDA' order by codigo" '3/09/2016
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function
    ''' <summary>
    ''' Fills the Monedas items in place from LoadMonedas rows and re-keys them by currency code,
    ''' using the same copy, append and remove scheme as CargarColeccionPeriodos. A repeated code in
    ''' the rows makes Add throw.
    ''' </summary>
    Public Sub CargarColeccionMonedas(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1

        For Each dr In dt.Rows
            ParametroMoneda = ParamGeneralesComercialERP.Monedas.Item(i)
            ParametroMoneda.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ' Paridad, ParidadMin and ParidadMax use the decimales rule and keep fractions; the
            ' decimal counts and UnidadDonacion use the Entero rule.
            ParametroMoneda.Paridad = FunGeneral.Sql2Vb(dr("PARIDAD"), eTipoDato.decimales)
            ParametroMoneda.Decimales = FunGeneral.Sql2Vb(dr("DECIM"), eTipoDato.Entero)
            ParametroMoneda.DecimalesPrecio = FunGeneral.Sql2Vb(dr("DECIMPRECIO"), eTipoDato.Entero)
            ParametroMoneda.UnidadDonacion = FunGeneral.Sql2Vb(dr("UNIDADDONACION"), eTipoDato.Entero) '3/09/2016
            ParametroMoneda.ParidadMin = FunGeneral.Sql2Vb(dr("PARIDADMIN"), eTipoDato.decimales)
            ParametroMoneda.ParidadMax = FunGeneral.Sql2Vb(dr("PARIDADMAX"), eTipoDato.decimales)
            ' i advances before Add here and after it in some other loaders. Item(i) has already
            ' been read either way, so the order has no effect.
            i = i + 1
            ParamGeneralesComercialERP.Monedas.Add(ParametroMoneda, ParametroMoneda.Codigo)
        Next


        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Monedas.Remove(1)
        Next

    End Sub

    ''' <summary>
    ''' Reads the config.empresa row with codigo 'Moneda' and stores its texto in MonedaBase.
    ''' Returns ReturnVac when there is no such row, and ReturnErr, with msgErr passed through to
    ''' ExecuteSql, when the reader is Nothing. MonedaBase keeps its old value in both of those
    ''' cases.
    ''' </summary>
    Public Function LoadMonedaBase(ByRef msgErr As String) As Char
        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)

        'Begin Cargando Parametros de Empresa
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " select * from gen_tabcod where empresa=@empresa and Tipo='config.empresa' and codigo = 'Moneda' "
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        rdrConf = vSql.ExecuteSql(msgErr)
        If IsNothing(rdrConf) = False Then
            ' Only the first matching row is read, and the reader is closed on both branches
            ' before returning.
            If rdrConf.Read Then
                ParamGeneralesComercialERP.MonedaBase = FunGeneral.Sql2Vb((rdrConf("texto")), eTipoDato.String)
                rdrConf.Close()
                Return ReturnOk
            Else
                rdrConf.Close()
                Return ReturnVac
            End If
        Else
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Same pattern as LoadMonedaBase, but for the config.contab row 'BiMoneda', whose texto goes
    ''' into Bimoneda.
    ''' </summary>
    Public Function LoadBimoneda(ByRef msgErr As String) As Char
        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)

        'Begin Cargando Parametros de Empresa
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " select * from gen_tabcod where empresa=@empresa and Tipo='config.contab' and codigo = 'BiMoneda' "
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        rdrConf = vSql.ExecuteSql(msgErr)
        If IsNothing(rdrConf) = False Then
            If rdrConf.Read Then
                ParamGeneralesComercialERP.Bimoneda = FunGeneral.Sql2Vb((rdrConf("texto")), eTipoDato.String)
                rdrConf.Close()
                Return ReturnOk
            Else
                rdrConf.Close()
                Return ReturnVac
            End If
        Else
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Loads the CONFIG.IMPUESTO rows ordered by code, then by Valor1. The company code is inserted
    ''' into the text through the $Empresa$ marker rather than bound as a parameter.
    ''' </summary>
    Public Function LoadImpuestos() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " SELECT Codigo, Valor1, Texto, Texto2, Texto1, Texto3 " & _
            "From Gen_Tabcod " & _
            " WHERE empresa='$Empresa$' and   (tipo='CONFIG.IMPUESTO') " & _
            " ORDER BY 1,2 "
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString

        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function
    ''' <summary>
    ''' Fills the Impuestos items from LoadImpuestos rows, keyed by the tax name in texto. A row
    ''' with a texto3 takes its rate from the entry of col named by texto3, as valid at fecha,
    ''' through GetImptoVig; otherwise it uses valor1. Either value is a percentage and is divided
    ''' by 100, so 19 becomes 0.19. col must hold an entry under every texto3 that appears, or the
    ''' lookup fails.
    ''' </summary>
    Public Sub CargarColeccionImpuestos(ByVal ds As DataSet, ByVal fecha As Date, ByVal col As Collection)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1

        For Each dr In dt.Rows
            ParametroImpuesto = ParamGeneralesComercialERP.Impuestos.Item(i)
            ParametroImpuesto.Nombre = FunGeneral.Sql2Vb(dr("texto").ToString, eTipoDato.String)
            ParametroImpuesto.Descripcion = FunGeneral.Sql2Vb(dr("texto1").ToString, eTipoDato.String)
            If FunGeneral.Sql2Vb(dr("texto3").ToString, eTipoDato.String) <> "" Then
                ParametroImpuesto.Tasa = GetImptoVig(col, fecha, FunGeneral.Sql2Vb(dr("texto3").ToString, eTipoDato.String)) / 100
            Else
                ParametroImpuesto.Tasa = FunGeneral.Sql2Vb(dr("valor1").ToString, eTipoDato.decimales) / 100
            End If

            ' The item is appended under its name before i advances; the originals are dropped
            ' after the loop, as in the other collection loaders.
            ParamGeneralesComercialERP.Impuestos.Add(ParametroImpuesto, ParametroImpuesto.Nombre)
            i = i + 1
        Next


        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Impuestos.Remove(1)
        Next

    End Sub
    ''' <summary>
    ''' Returns the rate of the last entry in col(VarVig) whose date is not after Dateaux, scanning
    ''' VarsvigF and VarsvigP in parallel. Dates should therefore be ascending, and 0 comes back
    ''' when no date qualifies. The loop stops one short of UBound because the loaders size both
    ''' arrays to Cont+1, leaving a blank final slot. Example: dates D1 &lt; D2 with rates 19 and
    ''' 20, and a Dateaux between them, return 19.
    ''' </summary>
    Public Function GetImptoVig(ByVal col As Collection, ByVal Dateaux As Date, ByVal VarVig As String) As Double

        For i As Integer = 0 To UBound(col(VarVig).VarsvigP) - 1
            ' Not (Dateaux < date) keeps entries dated on or before Dateaux. Each later match
            ' overwrites the result, so the newest qualifying entry wins.
            If Not (Dateaux < FunGeneral.Vb2Sql(col(VarVig).VarsvigF(i), eTipoDato.Fecha)) Then
                GetImptoVig = col(VarVig).VarsvigP(i)
            End If
        Next

    End Function


    ''' <summary>
    ''' Reads the listed config.comercial codes of the company and copies each row onto the matching
    ''' property of ParamGeneralesComercialERP. Codes missing from the table leave their property
    ''' untouched. Returns ReturnErr only when the reader is Nothing, and ReturnOk otherwise, even
    ''' when no rows came back.
    ''' </summary>
    Public Function LoadParametrosComercial(ByRef msgErr As String) As Char

        Dim Cod(20) As Integer, P As Integer
        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        Dim dts As New DataSet
        Dim Flg As Boolean

        Flg = False
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = " select * from gen_tabcod where empresa='$Empresa$' and Tipo='config.comercial' " & _
            " and codigo in ('decimales.cantidad','IF_AUTOCORTE','IF_SUBTOTAL','validaCheque',  'Origen', 'Usuario', 'Password', 'SubContrato', 'ServerPort', 'DIRECCIONIP','IF_HORASJORNADA',  'IF_textocolilla1', 'IF_textocolilla2', 'IF_textocolilla3','paramxbodega','CTACTE.CLIENTE','stockplinea','PRECIOPRECEDENTE','TasaICompuesto','FECHADOCTOCP') "
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(msgErr)
        If IsNothing(rdrConf) Then Return ReturnErr

        ' The first Read guards the loop. Flg turns True when the Read at the end of a pass finds
        ' no more rows, so each row is handled once.
        If rdrConf.Read Then

            While Flg = False
                With ParamGeneralesComercialERP

                    ' Option Compare Text makes these Case labels match regardless of case.
                    ' 'ValidaCheque' therefore catches validaCheque from the query list, and
                    ' 'Serverport' catches ServerPort.
                    Select Case rdrConf("Codigo")
                        Case "ParamXBodega"
                            .ParamXBodega = FunGeneral.Sql2Vb((rdrConf("texto").ToString), eTipoDato.Boolean)
                        Case "decimales.cantidad"
                            ' DecimalesCantidad comes from the numeric valor1 column but is
                            ' converted with the String rule; most other entries read texto.
                            .DecimalesCantidad = FunGeneral.Sql2Vb((rdrConf("valor1").ToString), eTipoDato.String)
                        Case "IF_AUTOCORTE"
                            .ImpFiscalSWAutocorte = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "IF_SUBTOTAL"
                            .ImpFiscalSWSubtotal = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "ValidaCheque"
                            .OrsanValidaCheque = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.Boolean)
                        Case "Origen"
                            .OrsanOrigen = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "Usuario"
                            .OrsanUsuario = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "Password"
                            .OrsanPassword = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "SubContrato"
                            .OrsanSubcontrato = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "Serverport"
                            .ServerPort = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "DireccionIp"
                            .OrsanDireccionIP = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "stockplinea"
                            .StockXLinea = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.Boolean)


                        Case "IF_HORASJORNADA"
                            ' IF_HORASJORNADA is read from valor1 as an integer, as TASAICOMPUESTO
                            ' is further down.
                            .ImpFiscalHorasJornada = FunGeneral.Sql2Vb(rdrConf("valor1").ToString, eTipoDato.Entero)
                        Case "IF_textocolilla1"
                            .ImpFiscalTextoColilla1 = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "IF_textocolilla2"
                            .ImpFiscalTextoColilla2 = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)
                        Case "IF_textocolilla3"
                            .ImpFiscalTextoColilla3 = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)

                        Case "CTACTE.CLIENTE"
                            .ModoCtaCte = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.String)

                        Case "PRECIOPRECEDENTE"
                            .PrecioPrecedente = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.Boolean)

                        Case "TASAICOMPUESTO"
                            .TasaInteresCompuesto = FunGeneral.Sql2Vb(rdrConf("valor1").ToString, eTipoDato.Entero)

                        Case "FECHADOCTOCP"
                            .FechaDoctoCP = FunGeneral.Sql2Vb(rdrConf("texto").ToString, eTipoDato.Boolean)

                    End Select

                End With
                Flg = Not rdrConf.Read
            End While
        End If

        rdrConf.Close()
        Return ReturnOk

    End Function

    ''' <summary>
    ''' Reads the con_secaux rows of type CLIENTE flagged 'C' and stores Secuencia in AuxCliente; if
    ''' several rows match, the last one read wins. Like LoadParametrosComercial, it returns
    ''' ReturnOk even when nothing was found.
    ''' </summary>
    Public Function LoadParametrosContab(ByRef msgErr As String) As Char

        Dim Cod(20) As Integer, P As Integer
        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        Dim dts As New DataSet
        Dim Flg As Boolean

        Flg = False
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "SELECT Secuencia, Tipo FROM con_secaux WHERE Empresa='$EMPRESA$' and Ind_Codigo_Valor='C' and Tipo in ('CLIENTE')"
        ' The marker in the text is $EMPRESA$; Replace still fills it because Option Compare Text
        ' makes the match ignore case.
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(msgErr)
        If IsNothing(rdrConf) Then Return ReturnErr

        If rdrConf.Read Then

            While Flg = False
                ParamGeneralesComercialERP.AuxCliente = FunGeneral.Sql2Vb(rdrConf("Secuencia").ToString, eTipoDato.Correlativo)
                Flg = Not rdrConf.Read
            End While
        End If

        rdrConf.Close()
        Return ReturnOk

    End Function
    '_________________________________________________________________________________________
    'function Write_ParametrosComercial
    '_________________________________________________________________________________________

    Public Function Write_ParametrosComercial(ByRef MsgErr As String) As Char
        ' Writes the fiscal-printer settings back to config.comercial by deleting and re-inserting
        ' one row per code: IF_AUTOCORTE, IF_SUBTOTAL, the three colilla texts and
        ' IF_HORASJORNADA. It returns ReturnErr at the first command whose reader is Nothing, so
        ' earlier codes stay written unless the caller's transaction undoes them. ReturnOk means
        ' all twelve commands ran.
        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql, sql1, sql2 As String
        Dim sqlStr As New System.Text.StringBuilder


        '----------------------------------------------------------------
        '.ImpFiscalSWAutocorte                                            
        '----------------------------------------------------------------

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_AUTOCORTE')
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ' sql1 is a delete template with the company filled in and $CODIGO$ left open. Each
        ' section copies it into sql before filling the code, so the template itself stays
        ' reusable.
        sql1 = " DELETE GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'CONFIG.COMERCIAL' AND CODIGO = '$CODIGO$' "
        sql1 = Replace(sql1, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        ' sql2 is the matching insert template that writes TEXTO; each section fills all five
        ' markers on a fresh copy.
        sql2 = " INSERT INTO GEN_TABCOD (EMPRESA, TIPO, CODIGO, NEMOTECNICO, DESCRIPCION, TEXTO) " & _
               " Values ('$EMPRESA$', 'CONFIG.COMERCIAL', '$CODIGO$', '$NEMOTECNICO$', '$DESCRIPCION$', '$TEXTO$') "

        sql = sql1
        sql = Replace(sql, "$CODIGO$", "IF_AUTOCORTE")

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        ' ExecuteSql gives back a reader even for DELETE and INSERT. A Nothing result ends the
        ' method; otherwise the reader is closed before the next command runs on the same VSQL.
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_AUTOCORTE')
        sql = ""
        sql = sql2
        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$CODIGO$", FunGeneral.Vb2Sql("IF_AUTOCORTE", eTipoDato.String))
        sql = Replace(sql, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_AUTOCORTE", eTipoDato.String))
        sql = Replace(sql, "$DESCRIPCION$", FunGeneral.Vb2Sql("Indicador para configurar Impresora Fiscal", eTipoDato.String))
        sql = Replace(sql, "$TEXTO$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalSWAutocorte, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()


        '----------------------------------------------------------------
        '.ImpFiscalSWSubtotal                                            
        '----------------------------------------------------------------

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_SUBTOTAL')
        sql = ""
        sql = sql1
        sql = Replace(sql, "$CODIGO$", "IF_SUBTOTAL")

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_SUBTOTAL')
        sql = ""
        sql = sql2
        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$CODIGO$", FunGeneral.Vb2Sql("IF_SUBTOTAL", eTipoDato.String))
        sql = Replace(sql, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_SUBTOTAL", eTipoDato.String))
        sql = Replace(sql, "$DESCRIPCION$", FunGeneral.Vb2Sql("Indicador para configurar Impresora Fiscal", eTipoDato.String))
        sql = Replace(sql, "$TEXTO$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalSWSubtotal, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()


        '----------------------------------------------------------------
        '.ImpFiscalTextoColilla1                                         
        '----------------------------------------------------------------

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA1')
        sql = ""
        sql = sql1
        sql = Replace(sql, "$CODIGO$", "IF_textocolilla1")

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA1')
        sql = ""
        sql = sql2
        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$CODIGO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA1", eTipoDato.String))
        sql = Replace(sql, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA1", eTipoDato.String))
        sql = Replace(sql, "$DESCRIPCION$", FunGeneral.Vb2Sql("Texto 1 para colilla", eTipoDato.String))
        sql = Replace(sql, "$TEXTO$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalTextoColilla1, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()


        '----------------------------------------------------------------
        '.ImpFiscalTextoColilla2                                         
        '----------------------------------------------------------------

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA2')
        sql = ""
        sql = sql1
        sql = Replace(sql, "$CODIGO$", "IF_textocolilla2")

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA2')
        sql = ""
        sql = sql2
        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$CODIGO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA2", eTipoDato.String))
        sql = Replace(sql, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA2", eTipoDato.String))
        sql = Replace(sql, "$DESCRIPCION$", FunGeneral.Vb2Sql("Texto 2 para colilla", eTipoDato.String))
        sql = Replace(sql, "$TEXTO$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalTextoColilla2, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()


        '----------------------------------------------------------------
        '.ImpFiscalTextoColilla3                                         
        '----------------------------------------------------------------

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA3')
        sql = ""
        sql = sql1
        sql = Replace(sql, "$CODIGO$", "IF_textocolilla3")

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_TEXTOCOLILLA3')
        sql = ""
        sql = sql2
        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$CODIGO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA3", eTipoDato.String))
        sql = Replace(sql, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_TEXTOCOLILLA3", eTipoDato.String))
        sql = Replace(sql, "$DESCRIPCION$", FunGeneral.Vb2Sql("Texto 3 para colilla", eTipoDato.String))
        sql = Replace(sql, "$TEXTO$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalTextoColilla3, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()


        '----------------------------------------------------------------
        '.ImpFiscalHoraJornada                              
        '----------------------------------------------------------------

        ' Delete tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_HORASJORNADA')
        sql1 = " DELETE GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'CONFIG.COMERCIAL' AND CODIGO = '$CODIGO$' "
        ' For IF_HORASJORNADA both templates are rebuilt, because the value goes into VALOR1
        ' instead of TEXTO. The code is filled directly into sql1 and sql2, since no later section
        ' reuses them.
        sql1 = Replace(sql1, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql1 = Replace(sql1, "$CODIGO$", "IF_HORASJORNADA")


        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql1)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        ' Insert tabla gen_tabcod (tipo='CONFIG.COMERCIAL', codigo='IF_HORASJORNADA')
        sql2 = " INSERT INTO GEN_TABCOD (EMPRESA, TIPO, CODIGO, NEMOTECNICO, DESCRIPCION, VALOR1) " & _
               " Values ('$EMPRESA$', 'CONFIG.COMERCIAL', '$CODIGO$', '$NEMOTECNICO$', '$DESCRIPCION$', '$VALOR1$') "
        sql2 = Replace(sql2, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql2 = Replace(sql2, "$CODIGO$", FunGeneral.Vb2Sql("IF_HORASJORNADA", eTipoDato.String))
        sql2 = Replace(sql2, "$NEMOTECNICO$", FunGeneral.Vb2Sql("IF_HORASJORNADA", eTipoDato.String))
        sql2 = Replace(sql2, "$DESCRIPCION$", FunGeneral.Vb2Sql("Indica la cantidad de horas de una jornada", eTipoDato.String))
        ' ImpFiscalHorasJornada is formatted with the String rule and sits between quotes in the
        ' template, so the number arrives as quoted text for VALOR1.
        sql2 = Replace(sql2, "$VALOR1$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.ImpFiscalHorasJornada, eTipoDato.String))

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sqlStr.Append(sql2)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql(MsgErr)

        If IsNothing(rdrConf) Then Return ReturnErr
        rdrConf.Close()

        Return ReturnOk
    End Function

    ''' <summary>
    ''' Reads the exchange rate of Moneda for the given date from Gen_Tascam into ParidadDia,
    ''' setting 0 when no row exists. Returns ReturnOk in both cases and ReturnErr only when the
    ''' reader is Nothing. MsgErr is ByVal here, so whatever ExecuteSql writes into it is not seen
    ''' by the caller.
    ''' </summary>
    Public Function LoadParidadDia(ByVal Moneda As String, ByVal fecha As String, ByVal MsgErr As String) As Char
        Dim vSql As New VSQL
        Dim rdrdia As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "Select Valor from Gen_Tascam Where Moneda = '$Moneda$' and Empresa = '$Empresa$' And Fecha = '$Fecha$' "
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$Moneda$", FunGeneral.Vb2Sql(Moneda, eTipoDato.String))
        ' fecha arrives as a string and goes through the Fecha rule of Vb2Sql before it is placed
        ' between quotes.
        sql = Replace(sql, "$Fecha$", FunGeneral.Vb2Sql(fecha, eTipoDato.Fecha))
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrdia = vSql.ExecuteSql(MsgErr)
        If IsNothing(rdrdia) Then Return ReturnErr
        If rdrdia.Read Then
            ParamGeneralesComercialERP.ParidadDia = FunGeneral.Sql2Vb(rdrdia("valor").ToString, eTipoDato.String)
        Else
            ParamGeneralesComercialERP.ParidadDia = 0
        End If

        rdrdia.Close()
        Return ReturnOk

    End Function
    ''' <summary>
    ''' Loads the payment conditions whose Tipo is 'gen_pago' followed by sistema, so the default
    ''' 'VENTAS' selects gen_pagoVENTAS rows. The texto and valor columns are aliased to the names
    ''' CargarColeccionPagos reads.
    ''' </summary>
    Public Function LoadPagos(Optional ByVal sistema As String = "VENTAS") As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet


        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ' credito turns an empty texto5 into 'S' and passes other values through, null included.
        ' For VENTAS, bloqueado is 'S' when the code is also listed under GEN_PAGOVTASCONTADO and
        ' 'N' otherwise; any other sistema gets an empty bloqueado. The IIf is evaluated in VB
        ' before the query is sent.
        sql = "SELECT Tipo, " & _
                  "Codigo, " & _
                  "Descripcion, " & _
                  "Texto1 TipoDoctoPago, " & _
                  "Texto2 CuentaDeclaracion, " & _
                  "Texto3 CuentaPago, " & _
                  "Texto4 Vigencia, " & _
                  "Valor1 DiasCuota, " & _
                  "Valor2 NroCuotas, " & _
                  "Valor3 Porc," & _
                  "valor4 diferido, " & _
                  "valor5 DiaCuota , " & _
                  "Moneda , case when coalesce(texto5,'S') = '' then 'S' else texto5 end credito  , " & _
                   IIf(sistema = "VENTAS", " (case when codigo in (select codigo from gen_tabcod where tipo= 'GEN_PAGOVTASCONTADO' and empresa ='$Empresa$') then 'S' else 'N' end)", "''") & " as bloqueado," &
                  "relaciontipo1 as 'TipoP' " &
           "FROM gen_tabcod " &
           "WHERE empresa = '$EMPRESA$' and Tipo in ('gen_pago' + @sistema) "

        ' The $Empresa$ marker in the subquery and the $EMPRESA$ marker in the main filter are
        ' both filled by this one case-insensitive Replace.
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        ' If(sistema, "") turns a Nothing argument into an empty string, which selects only rows
        ' whose Tipo is exactly gen_pago.
        vSql.AddParameter("@sistema", If(sistema, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Fills the Pagos items from LoadPagos rows and re-keys them by Codigo with the shared copy,
    ''' append and remove scheme. Sistema receives the full Tipo value, such as gen_pagoVENTAS.
    ''' </summary>
    Public Sub CargarColeccionPagos(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        For Each dr In dt.Rows
            ParametrosPagos = ParamGeneralesComercialERP.Pagos.Item(i)
            ParametrosPagos.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametrosPagos.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            ParametrosPagos.Sistema = FunGeneral.Sql2Vb(dr("TIPO").ToString, eTipoDato.String)
            ParametrosPagos.TipoDoctoPago = FunGeneral.Sql2Vb(dr("TIPODOCTOPAGO").ToString, eTipoDato.String)
            ParametrosPagos.CuentaDeclaracion = FunGeneral.Sql2Vb(dr("CUENTADECLARACION").ToString, eTipoDato.String)
            ParametrosPagos.CuentaPago = FunGeneral.Sql2Vb(dr("CUENTAPAGO").ToString, eTipoDato.String)
            ParametrosPagos.Vigencia = FunGeneral.Sql2Vb(dr("VIGENCIA").ToString, eTipoDato.String)
            ParametrosPagos.DiasCuota = FunGeneral.Sql2Vb(dr("DIASCUOTA").ToString, eTipoDato.Correlativo)
            ParametrosPagos.NroCuotas = FunGeneral.Sql2Vb(dr("NROCUOTAS").ToString, eTipoDato.Correlativo)
            ParametrosPagos.Porc = FunGeneral.Sql2Vb(dr("PORC").ToString, eTipoDato.decimales)
            ParametrosPagos.Diferido = FunGeneral.Sql2Vb(dr("DIFERIDO").ToString, eTipoDato.Entero)
            ParametrosPagos.DiaCuota = FunGeneral.Sql2Vb(dr("DIACUOTA").ToString, eTipoDato.Entero)
            ParametrosPagos.Moneda = FunGeneral.Sql2Vb(dr("MONEDA").ToString, eTipoDato.String)
            ' credito and bloqueado go through the Boolean rule of Sql2Vb. A null credito reaches
            ' it as the empty string that ToString gives for DBNull.
            ParametrosPagos.credito = FunGeneral.Sql2Vb(dr("CREDITO").ToString, eTipoDato.Boolean)
            ParametrosPagos.Bloqueado = FunGeneral.Sql2Vb(dr("BLOQUEADO").ToString, eTipoDato.Boolean)
            ParametrosPagos.Tipo = FunGeneral.Sql2Vb(dr("tipoP").ToString, eTipoDato.String)

            i = i + 1
            ParamGeneralesComercialERP.Pagos.Add(ParametrosPagos, ParametrosPagos.Codigo)
        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Pagos.Remove(1)
        Next

    End Sub
    ''' <summary>
    ''' Lists the distinct texto values of the company's CONFIG.PARAM rows as Codigo, one row per
    ''' dated parameter. CargarColeccionVigenciaImpuestos2 then fetches the dated values of each
    ''' one.
    ''' </summary>
    Public Function LoadVigenciaImpuestos() As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "select distinct Texto Codigo from gen_tabcod where tipo='CONFIG.PARAM'  and Empresa='$Empresa$' order by texto "
        sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Groups consecutive rows that share codigo into one CollVigencia item, keyed by the code.
    ''' VarsvigF holds the fecha values and VarsvigP the absolute valor divided by 100. The rows
    ''' must carry codigo, fecha and valor columns, be sorted by codigo, and number at least one,
    ''' since the first code is read from row 0 before the loop.
    ''' </summary>
    Public Sub CargarColeccionVigenciaImpuestos(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        Dim Cont As Integer = 0, varImp As String
        Dim Valores(20) As Object, vfec(20) As Object

        varImp = dt.Rows(0)("codigo").ToString

        For Each dr In dt.Rows
            ' A change of code closes the previous group. Its arrays are trimmed to Cont+1 slots,
            ' leaving one blank slot after the values that GetImptoVig skips. They are then stored
            ' and the item added, and fresh 21-slot arrays start the next group.
            If varImp <> FunGeneral.Sql2Vb(dr("codigo").ToString, eTipoDato.String) Then
                ParametroVigencia = ParamGeneralesComercialERP.CollVigencia.Item(i)
                ParametroVigencia.Formula = varImp
                ReDim Preserve Valores(Cont)
                ReDim Preserve vfec(Cont)
                ParametroVigencia.VarsvigF = Valores
                ParametroVigencia.VarsvigP = vfec
                ParamGeneralesComercialERP.CollVigencia.Add(ParametroVigencia, ParametroVigencia.Formula)
                i = i + 1
                ReDim Valores(20)
                ReDim vfec(20)
                varImp = FunGeneral.Sql2Vb(dr("codigo").ToString, eTipoDato.String)
                Cont = 0
            End If

            ' The arrays start with upper bound 20 and grow to Cont+20 when full. The 22nd value
            ' of a group (Cont 21) therefore raises the upper bound to 41.
            If Cont > UBound(Valores) Then
                ReDim Preserve Valores(Cont + 20)
                ReDim Preserve vfec(Cont + 20)
            End If

            Valores(Cont) = FunGeneral.Sql2Vb(dr("fecha").ToString, eTipoDato.String)
            ' Math.Abs drops the sign and the division turns a percentage into a fraction, so -19
            ' becomes 0.19.
            vfec(Cont) = Math.Abs(FunGeneral.Sql2Vb(dr("valor").ToString, eTipoDato.decimales) / 100)

            Cont = Cont + 1
        Next

        ' The last group is never closed inside the loop, so it is stored here in the same way.
        ParametroVigencia = ParamGeneralesComercialERP.CollVigencia.Item(i)
        ParametroVigencia.Formula = varImp
        ReDim Preserve Valores(Cont)
        ReDim Preserve vfec(Cont)
        ParametroVigencia.VarsvigF = Valores
        ParametroVigencia.VarsvigP = vfec
        ParamGeneralesComercialERP.CollVigencia.Add(ParametroVigencia, ParametroVigencia.Formula)

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.CollVigencia.Remove(1)
        Next

    End Sub
    ''' <summary>
    ''' For each code listed by LoadVigenciaImpuestos, queries that code's CONFIG.PARAM rows, with
    ''' descripcion as the date and valor1 as the value. It stores them in a CollVigencia item keyed
    ''' by the code and re-keys the collection as the other loaders do. Unlike the first version, it
    ''' keeps the values as read, without Abs or division, and runs one query per code.
    ''' </summary>
    Public Sub CargarColeccionVigenciaImpuestos2(ByVal ds As DataSet, ByRef msgerr As String)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        Dim Cont As Integer = 0
        Dim Valores(20) As Object, vfec(20) As Object
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        Dim Reader As SqlDataReader

        For Each dr In dt.Rows
            'Cargando Valores

            vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
            vSql.ClearParameter()
            sqlStr.Remove(0, sqlStr.Length)
            sql = " Select Descripcion Fecha, Valor1 Valor From Gen_Tabcod " & _
                    "Where Tipo = 'Config.Param' and  Empresa = '$Empresa$' and texto = '$CodVig$' "
            sql = Replace(sql, "$Empresa$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
            ' The code is placed in the SQL text between quotes rather than bound as a parameter.
            sql = Replace(sql, "$CodVig$", FunGeneral.Sql2Vb(dr("codigo").ToString, eTipoDato.String))

            sqlStr.Append(sql)
            vSql.tSql = sqlStr.ToString
            Reader = vSql.ExecuteSql(msgerr)
            ' The arrays and counter are reset for each code, so each item gets only its own dates
            ' and values.
            ReDim Valores(20)
            ReDim vfec(20)
            Cont = 0
            Dim Flg As Boolean = False
            If Reader.Read Then
                While Flg = False

                    If Cont > UBound(Valores) Then
                        ReDim Preserve Valores(Cont + 20)
                        ReDim Preserve vfec(Cont + 20)
                    End If

                    Valores(Cont) = FunGeneral.Sql2Vb(Reader("fecha").ToString, eTipoDato.String)
                    vfec(Cont) = FunGeneral.Sql2Vb(Reader("valor"), eTipoDato.decimales)

                    Cont = Cont + 1
                    Flg = Not Reader.Read

                End While
            End If
            Reader.Close()

            ' Trimming to Cont+1 leaves one blank slot after the values, which matches the bound
            ' GetImptoVig uses. A code with no rows ends with a single blank slot.
            ReDim Preserve Valores(Cont)
            ReDim Preserve vfec(Cont)

            ParametroVigencia = ParamGeneralesComercialERP.CollVigencia.Item(i)
            ParametroVigencia.Formula = FunGeneral.Sql2Vb(dr("codigo").ToString, eTipoDato.String)
            ParametroVigencia.VarsvigF = Valores
            ParametroVigencia.VarsvigP = vfec
            ' Fecha is False when the first stored date text is six characters long, and True
            ' otherwise, including when the code had no rows and Valores(0) is empty.
            ParametroVigencia.Fecha = IIf(Len(Valores(0)) = 6, False, True)
            ParamGeneralesComercialERP.CollVigencia.Add(ParametroVigencia, ParametroVigencia.Formula)
            i = i + 1
        Next

        For i = 1 To ds.Tables(0).Rows.Count
            ParamGeneralesComercialERP.CollVigencia.Remove(1)
        Next



    End Sub
    Public Function Loadbancos() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "select codigo, descripcion from $Tabla$ where empresa=@empresa and tipo='FLEX_BANCOS' "
            sql = Replace(sql, "$Tabla$", "GEN_TABSB1" & ParamGeneralesComercialERP.BDSap)
        Else
            sql = "select codigo, descripcion from gen_tabcod where empresa=@empresa and tipo='GEN_BANCOS' "
        End If
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If

    End Function

    ''' <summary>
    ''' Fills the Bancos items and re-keys them by bank code with the copy, append and remove scheme
    ''' shared by the collection loaders.
    ''' </summary>
    Public Sub CargarColeccionBancos(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroBanco = ParamGeneralesComercialERP.Bancos.Item(i)

            ParametroBanco.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroBanco.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.Bancos.Add(ParametroBanco, ParametroBanco.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Bancos.Remove(1)
        Next
    End Sub
    ''' <summary>
    ''' Loads warehouse codes and descriptions. With EsSap they come from the FLEX_BODEGAS rows of
    ''' the GEN_TABSB1 plus BDSap table. Otherwise the config.tabdoc row with codigo 'Bodega' names,
    ''' in its Texto, the gen_tabcod tipo that holds the warehouses, and rows are returned only if
    ''' that config row's vigencia is not 'N'.
    ''' </summary>
    Public Function Loadbodegas() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        If ParamGeneralesComercialERP.EsSap Then
            sql = "select codigo,descripcion from $tabla$ where empresa='$Empresa$' AND TIPO='FLEX_BODEGAS' "
            ' The marker is written $tabla$ in the text and $Tabla$ here; the case-insensitive
            ' Replace still fills it.
            sql = Replace(sql, "$Tabla$", "GEN_TABSB1" & ParamGeneralesComercialERP.BDSap)
        Else
            sql = " SELECT  t.Codigo, t.descripcion " & _
            " FROM gen_tabcod c, gen_tabcod t WHERE c.empresa = '$Empresa$' and c.tipo= 'config.tabdoc' " & _
            " And c.empresa = t.Empresa And c.Texto = t.tipo and Coalesce(c.vigencia,'')<>'N' " & _
            " and c.codigo= 'Bodega' ORDER BY 1"
        End If

        ' The company code is inserted as it stands, without Vb2Sql, into both variants.
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Fills the Bodegas items from the warehouse rows and re-keys them by warehouse code; a
    ''' repeated code makes Add throw.
    ''' </summary>
    Public Sub CargarColeccionBodegas(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroBodega = ParamGeneralesComercialERP.Bodegas.Item(i)

            ParametroBodega.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroBodega.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.Bodegas.Add(ParametroBodega, ParametroBodega.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Bodegas.Remove(1)
        Next
    End Sub
    ''' <summary>
    ''' Lists distinct location codes. A blank Bodega takes every tipo that starts with
    ''' 'Bod.Ubicacion'. Otherwise the tipo is found in two steps: the config.tabdoc 'bodega' row
    ''' names the warehouse table, and that table's row for Bodega names, in its texto, the location
    ''' table.
    ''' </summary>
    Public Function LoadUbicaciones(ByVal Bodega As String) As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = " Select distinct(Codigo) from gen_tabcod where empresa = '$EMPRESA$' and "


        If Trim(Bodega) = "" Then
            sql &= " Tipo Like 'Bod.Ubicacion%'"
        Else
            sql &= " Tipo = (select texto from gen_tabcod where codigo = '$Bodega$' and Empresa='$EMPRESA$' and tipo = (Select texto from gen_tabcod where tipo = 'config.tabdoc' and codigo = 'bodega' and Empresa='$EMPRESA$') )"

        End If

        ' The quoted bodega marker becomes the @bodega parameter. The parameter is added even for
        ' a blank Bodega, where the query does not refer to it.
        sql = Replace(sql, "'$Bodega$'", "@bodega")
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@bodega", If(Bodega, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' The query returns only Codigo, so both Codigo and Descripcion of each Ubicaciones item get
    ''' the code, and the items are keyed by it.
    ''' </summary>
    Public Sub CargarColeccionUbicaciones(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroUbicacion = ParamGeneralesComercialERP.Ubicaciones.Item(i)

            ParametroUbicacion.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroUbicacion.Descripcion = FunGeneral.Sql2Vb(dr("Codigo").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.Ubicaciones.Add(ParametroUbicacion, ParametroUbicacion.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Ubicaciones.Remove(1)
        Next
    End Sub
    ''' <summary>
    ''' Only in EsSap mode is there a query, which reads codes and descriptions from ViasPagoTCSap
    ''' for the company; otherwise the command text is a single space.
    ''' </summary>
    Public Function LoadViapagoTC() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "select codigo,descripcion from ViasPagoTCSap where empresa=@empresa "
        Else
            sql = " "
        End If

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Fills the ViaPagoTC items from the rows of LoadViapagoTC and re-keys them by code.
    ''' </summary>
    Public Sub CargarColeccionViaPagoTC(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroViaPago = ParamGeneralesComercialERP.ViaPagoTC.Item(i)

            ParametroViaPago.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroViaPago.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.ViaPagoTC.Add(ParametroViaPago, ParametroViaPago.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.ViaPagoTC.Remove(1)
        Next
    End Sub


    ''' <summary>
    ''' In EsSap mode, reads the flex_tarjetas rows of the GEN_TABSB1 plus BDSap table; otherwise
    ''' the command text is a single space. Both markers are replaced in either case.
    ''' </summary>
    Public Function LoadCodigoTC() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "select codigo,descripcion from $Tabla$ where empresa='$Empresa$' and tipo='flex_tarjetas'"
        Else
            sql = " "
        End If
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sql = Replace(sql, "$Tabla$", "GEN_TABSB1" & ParamGeneralesComercialERP.BDSap)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' The CodigosTC items are filled through the ParametroViaPago reference and keyed by code.
    ''' </summary>
    Public Sub CargarColeccionCodigosTC(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroViaPago = ParamGeneralesComercialERP.CodigosTC.Item(i)

            ParametroViaPago.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroViaPago.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.CodigosTC.Add(ParametroViaPago, ParametroViaPago.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.CodigosTC.Remove(1)
        Next
    End Sub


    Public Function LoadVendedores() As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "select codigo,descripcion from $Tabla$ where empresa=@empresa AND TIPO='FLEX_VENDEDORES' "
            sql = Replace(sql, "$Tabla$", "GEN_TABSB1" & ParamGeneralesComercialERP.BDSap)
        Else
            sql = "select CODIGO,descripcion from gen_tabcod where Empresa=@empresa  and Tipo=(Select Texto From Gen_Tabcod Where Empresa = @empresa and Tipo = 'CONFIG.TABDOC' And Codigo = 'vendedor') " & _
                    " and not isnull(Vigencia, '') = 'N' Order By codigo "
        End If
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Fills the Vendedores items from the seller rows and re-keys them by seller code.
    ''' </summary>
    Public Sub CargarColeccionVendedores(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroVend = ParamGeneralesComercialERP.Vendedores.Item(i)

            ParametroVend.Codigo = FunGeneral.Sql2Vb(dr("CODIGO").ToString, eTipoDato.String)
            ParametroVend.Descripcion = FunGeneral.Sql2Vb(dr("DESCRIPCION").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.Vendedores.Add(ParametroVend, ParametroVend.Codigo)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Vendedores.Remove(1)
        Next
    End Sub

#Region "Inventario"
    ''' <summary>
    ''' Builds a stock list into ReturnDS after clearing DtGrStocks. In EsSap mode it reads the
    ''' StockProducto1 view. Otherwise it sums Cantidad times FactorInventario over approved,
    ''' non-annulled lines dated from fechaApertura, per product and warehouse (and per location
    ''' with BUbicacion). Only stock-controlled, active products that the ctacte is authorised for
    ''' are counted. Products whose real and projected sums are both zero are dropped.
    ''' </summary>
    Public Function LoadStock(ByVal Producto As String, ByVal cadenaProducto As String, ByVal descripcion As String, ByVal bodega As String, ByVal fechaApertura As Date, ByVal Ctacte As String, ByVal BUbicacion As Boolean, ByVal BStockP As Boolean, ByVal bStockMi As Boolean, ByVal BstockMa As Boolean) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrStocks.Clear()

        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "  select PRODUCTO, DESCPRODUCTO 'DESCRIPCION', STOCK from StockProducto1 where 1=1 $Producto$ " & _
            " $Descripcion$ $Bodega$ "

        Else
            sql = "Select  PRODUCTO.PRODUCTO as PRODUCTO, PRODUCTO.GLOSA as DESCRIPCION, \\" & _
           " sum (coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) as Stock, documentod.bodega \\" & _
           " , $UbicacionS$, $StockP$, $StockMi$, $StockMa$ \\" & _
           " from documentod documentod, producto producto, documento documento WITH (NOLOCK)  \\" & _
           " where producto.empresa =  '$Empresa$' and producto.validastock = 'S' and producto.vigente = 'S'  \\" & _
           " And documento.empresa = Producto.empresa \\" & _
           " and documento.fecha >='$FechaApertura$' " & _
           " and  documento.vigencia <> 'A' and documento.aprobacion = 'S' \\" & _
           " and documentod.empresa = documento.empresa \\" & _
           " and documentod.tipodocto = documento.Tipodocto and documentod.correlativo = documento.correlativo \\" & _
           " and (documentod.factorinventario <> 0 or documentod.FACTORINVPROYECTADO <>0) and documentod.bodega <> ''  \\" & _
           " and documentod.producto = producto.producto  And ( documento.Vigencia <> 'N' or documentod.Factorinventario <> 0)  \\" & _
           " and documentod.producto $Cproducto$ $Producto$ and documentod.bodega like $Bodega$ and documentod.Ubicacion like $Ubicacion$ \\" & _
           "  and producto.glosa like $glosa$ \\" & _
           " and 's' = raltaren.autorizac(documentod.empresa, $Ctacte$, documentod.producto) \\" & _
           " group by PRODUCTO.EMPRESA, PRODUCTO.PRODUCTO,PRODUCTO.GLOSA,PRODUCTO.TIPOPRODUCTO, \\" & _
           " Producto.STOCKMINIMO, Producto.STOCKMAXIMO, Producto.precioventa, documentod.bodega $UbicacionG$ \\" & _
           " having producto.producto <> '' and " & _
           "(sum(coalesce(documentod.factorinventario*documentod.cantidad,0)) <> 0 OR \\" & _
           " sum(coalesce(documentod.FACTORINVPROYECTADO*documentod.cantidad,0)) <> 0)  " & _
           "order by producto.producto"

            sql = Replace(sql, "$Tipo$", IIf(cadenaProducto = "", "Producto", "Cadena"))
            ' The \\ pairs in the template become line breaks here, before the other markers are
            ' filled.
            sql = Replace(sql, "\\", vbNewLine)
        End If

        If ParamGeneralesComercialERP.EsSap = True Then

            ' Each EsSap filter is added only for a non-blank value. The description matches as a
            ' prefix, while product and warehouse are LIKE patterns taken as given.
            If Not Producto = "" Then sql = Replace(sql, "$Producto$", " and producto like @producto") Else sql = Replace(sql, "$Producto$", "")
            If Not descripcion = "" Then sql = Replace(sql, "$Descripcion$", " and DESCPRODUCTO like @descripcion + '%'") Else sql = Replace(sql, "$Descripcion$", "")
            If Not bodega = "" Then sql = Replace(sql, "$Bodega$", " and bodega like @bodega") Else sql = Replace(sql, "$Bodega$", "")

        Else
            sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
            sql = Replace(sql, "$FechaApertura$", FunGeneral.Vb2Sql(fechaApertura, eTipoDato.Fecha))

            ' BUbicacion adds the location both to the select list and to the GROUP BY, so stock
            ' splits per location. Otherwise a constant empty ubicacion column keeps the same
            ' result shape.
            If BUbicacion Then
                sql = Replace(sql, "$UbicacionS$", " documentod.ubicacion ")
                sql = Replace(sql, "$UbicacionG$", " ,documentod.ubicacion ")
            Else
                sql = Replace(sql, "$UbicacionS$", " '' as ubicacion ")
                sql = Replace(sql, "$UbicacionG$", " ")
            End If

            If BStockP Then
                ' Projected stock adds the unassigned part of projected lines. A line with
                ' Cantidad 10, CantidadAsignada 4, FactorInventario 0 and FactorInvProyectado 1
                ' contributes 0 + 6 = 6.
                sql = Replace(sql, "$StockP$", " Sum((documentod.Cantidad * documentod.FactorInventario + (documentod.Cantidad - documentod.CantidadAsignada) * documentod.FactorInvProyectado)) as StockP ")
            Else
                sql = Replace(sql, "$StockP$", " '' as StockP ")
            End If

            If bStockMi Then
                sql = Replace(sql, "$StockMi$", " producto.stockminimo ")
            Else
                sql = Replace(sql, "$StockMi$", " '' as StockMi ")
            End If

            If BstockMa Then
                sql = Replace(sql, "$StockMa$", " producto.stockmaximo ")
            Else
                sql = Replace(sql, "$StockMa$", " '' as StockMa ")
            End If

            ' Without cadenaProducto, the product matches by prefix through @producto, or matches
            ' everything when Producto is blank. With it, ParametrizarLista turns the list into an
            ' IN clause, and a list it cannot parse ends the call with ReturnErr and ReturnDS set
            ' to Nothing.
            If cadenaProducto = "" Then
                sql = Replace(sql, "$CProducto$", " like ")
                sql = Replace(sql, "$Producto$", IIf(Producto = "", "'%'", "@producto + '%'"))

            Else
                Dim listaProductos As String = ParametrizarLista(vSql, cadenaProducto, "lprod")
                If listaProductos Is Nothing Then
                    ReturnDS = Nothing
                    Return ReturnErr
                End If
                sql = Replace(sql, "$CProducto$", " in ")
                sql = Replace(sql, "$Producto$", "( " & listaProductos & " )")
            End If

            ' Warehouse and description are bound as parameters when given and match everything
            ' through '%' when blank; the location always matches everything. $Glosa$ and $ctacte$
            ' fill $glosa$ and $Ctacte$ through the case-insensitive Replace.
            sql = Replace(sql, "$Bodega$", IIf(bodega = "", "'%'", "@bodega"))
            sql = Replace(sql, "$Glosa$", IIf(descripcion = "", "'%'", "@descripcion"))
            sql = Replace(sql, "$Ubicacion$", "'%'")
            sql = Replace(sql, "$ctacte$", IIf(Ctacte = "", "''", "@ctacte"))
        End If

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        ' All four parameters are bound on every call, blanks as empty strings, whether or not the
        ' final text refers to them.
        vSql.AddParameter("@producto", If(Producto, ""))
        vSql.AddParameter("@descripcion", If(descripcion, ""))
        vSql.AddParameter("@bodega", If(bodega, ""))
        vSql.AddParameter("@ctacte", If(Ctacte, ""))

        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Loads stock by product into ReturnDS after clearing DtGrStocks. In EsSap mode it selects
    ''' from the StockProducto plus BDSap view, with optional warehouse, product-prefix and
    ''' description-prefix filters. Otherwise it calls sp_consultastock with positional arguments in
    ''' one of three shapes: by lot, plain, or with an alternative product. In the last two shapes,
    ''' SinStock swaps in SP_consultaProdSinStock.
    ''' </summary>
    Public Function LoadStockPA(ByVal Producto As String, ByVal descripcion As String, ByVal bodega As String, ByVal Ctacte As String, ByVal Ubicacion As String, ByVal lote As String, ByVal Fecha As Date, ByVal ListaPrecio As String, ByVal IdLisPrecio As Long, ByVal BSLote As Boolean, ByVal BSalternativo As Boolean, ByVal BUnidadF As Boolean, ByVal BUbicacion As Boolean, ByVal BStockP As Boolean, ByVal bStockMi As Boolean, ByVal BstockMa As Boolean, ByVal ProductoAlt As String, ByVal SinStock As Boolean) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql, Aux As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrStocks.Clear()

        If ParamGeneralesComercialERP.EsSap Then
            sql = "select * from $tabla$ where 1=1 "
            sql = Replace(sql, "$tabla$", "StockProducto" & ParamGeneralesComercialERP.BDSap)
            If bodega <> "" Then
                sql &= " and  bodega = '$Bodega$'"
                sql = Replace(sql, "'$Bodega$'", "@bodega")
            End If
            If Producto <> "" Then
                sql &= " and producto like '$Producto$%'"
                sql = Replace(sql, "'$Producto$%'", "@producto + '%'")
            End If
            If descripcion <> "" Then
                sql &= " and glosa like '$Descripcion$%'"
                sql = Replace(sql, "'$Descripcion$%'", "@descripcion + '%'")
            End If
        Else
            ' The current-account argument is @ctacte when given and an empty literal otherwise.
            ' Each variant ends with it, except the lot variant without a ctacte, which stops
            ' after the lot pattern.
            If Ctacte <> "" Then Aux = ", @ctacte" Else Aux = ",''"
            If BSLote Then
                ' Product, description, warehouse, location and lot are sent as LIKE prefixes by
                ' appending %. The price-list id is passed only when ListaPrecio is non-blank, and
                ' 0 otherwise. BUbicacion picks the ProductoBodegaUbicacion or
                ' ProductoBodegaSinUbicacion mode string.
                sql = " execute sp_consultastock '" & ParamGeneralesComercialERP.Empresa & "'," & _
                    "'" & FunGeneral.Vb2Sql(Producto, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(descripcion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(bodega, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(Ubicacion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(Fecha, eTipoDato.Fecha) & "'," & _
                    IIf(ListaPrecio <> "", IdLisPrecio, 0) & "," & IIf(Not BUbicacion, "'ProductoBodegaSinUbicacion'", "'ProductoBodegaUbicacion'") & ", 'S' , '" & FunGeneral.Vb2Sql(lote, eTipoDato.String) & "%'"
                ' With a ctacte, the lot call is padded with 'N', '', 'N', so @ctacte becomes the
                ' fourteenth argument, as in the other two variants.
                If Ctacte <> "" Then sql = sql & ", 'N', '', 'N' " & Aux
            Else
                ' The plain variant sends 'N' and an empty alternative-product argument; the
                ' alternative variant sends 'S' and @productoalt. BUnidadF then adds 'S' or 'N'
                ' after it.
                If BSalternativo = False Then
                    sql = " execute sp_consultastock '" & ParamGeneralesComercialERP.Empresa & "'," & _
                        "'" & FunGeneral.Vb2Sql(Producto, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(descripcion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(bodega, eTipoDato.String) & "%'," & _
                        "'" & FunGeneral.Vb2Sql(Ubicacion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(Fecha, eTipoDato.Fecha) & "'," & _
                    IIf(ListaPrecio <> "", IdLisPrecio, 0) & "," & IIf(Not BUbicacion, "'ProductoBodegaSinUbicacion'", "'ProductoBodegaUbicacion'") & ", 'N' ,'','N', " & "'" & "" & "'" & IIf(BUnidadF, ",'S'", ",'N'") & Aux
                Else
                    sql = " execute sp_consultastock '" & ParamGeneralesComercialERP.Empresa & "'," & _
                        "'" & FunGeneral.Vb2Sql(Producto, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(descripcion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(bodega, eTipoDato.String) & "%'," & _
                        "'" & FunGeneral.Vb2Sql(Ubicacion, eTipoDato.String) & "%'," & _
                    "'" & FunGeneral.Vb2Sql(Fecha, eTipoDato.Fecha) & "'," & _
                    IIf(ListaPrecio <> "", IdLisPrecio, 0) & ", " & IIf(Not BUbicacion, "'ProductoBodegaSinUbicacion'", "'ProductoBodegaUbicacion'") & ", 'N' ,'','S', " & "@productoalt" & IIf(BUnidadF, ",'S'", ",'N'") & Aux
                End If
                If SinStock Then sql = Replace(sql, "execute sp_consultastock", "execute SP_consultaProdSinStock")
            End If
        End If


        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        ' All five parameters are bound every time, whether or not the chosen text refers to them.
        vSql.AddParameter("@bodega", If(bodega, ""))
        vSql.AddParameter("@producto", If(Producto, ""))
        vSql.AddParameter("@descripcion", If(descripcion, ""))
        vSql.AddParameter("@ctacte", If(Ctacte, ""))
        vSql.AddParameter("@productoalt", If(ProductoAlt, ""))
        ' The timeout is raised to 2500 before GetDataSet runs the stock query or procedure.
        vSql.TimeOut(2500)
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Computes the stock of one product into the given IStock. Stock counts real movements dated
    ''' on or before fecha; StockFuturo counts all real movements. StockP and StockPFuturo add
    ''' unassigned projected quantities, StockP only for lines with FechaEntrega on or before fecha.
    ''' Lines of the document being edited (TipoDocto, Correlativo) are left out, as are documents
    ''' before fechaApertura, annulled ones and unapproved ones. serie, lote, fechavcto, bodega and
    ''' ubicacion narrow the lines when given.
    ''' </summary>
    Public Function LoadStockproducto(ByVal stock As IStock, ByVal Producto As String, ByVal serie As String, ByVal lote As String, ByVal fechavcto As Date, ByVal bodega As String, ByVal Ubicacion As String, ByVal TipoDocto As String, ByVal correlativo As Long, ByVal fecha As Date, ByVal paramBodega As Boolean, ByVal fechaApertura As Date, ByVal advStockMinimo As Boolean, ByVal curtipodoctoBodega As Boolean) As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql, sqlStockMinimo As String
        Dim sqlStr As New System.Text.StringBuilder

        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)

        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        'una bodega puede o no tener un stock minimo?, ahi debe devolver lo que hay en dproduc
        sqlStockMinimo = " (select stockminimo from producto where producto = '$PRODUCTO$' and empresa = '$EMPRESA$') as 'stockminimo' "
        ' With paramBodega, the minimum comes from prodBodegas for that warehouse when it is
        ' non-zero, and falls back to the product's own minimum otherwise. A warehouse minimum of
        ' 0 and a product minimum of 5 give 5.
        If paramBodega Then
            sqlStockMinimo = " ( select (case when coalesce(pb.STOCKMINIMO,0)=0 then p.stockminimo else coalesce(pb.STOCKMINIMO,0) end) stock\" &
                             " from producto p left join prodBodegas pb " &
                             " \ on p.empresa = pb.empresa and p.producto = pb.producto and pb.bodega = '$BODEGA$'" &
                             " \ where p.producto = '$PRODUCTO$' and p.empresa = '$EMPRESA$'" &
                             " \ ) as 'stockminimo'"
        End If

        ' Without ubicacion there is no GROUP BY, so the aggregate always returns exactly one row.
        ' ReturnVac can only arise when a location filter matches no lines.
        sql = "SELECT  coalesce(Sum(dd.Cantidad*dd.FactorInventario*$FACTORFECHA$),0) Stock, \" &
              " coalesce(Sum(dd.Cantidad*dd.FactorInventario),0) StockFuturo, \" &
              " coalesce(Sum((dd.Cantidad*dd.FactorInventario+(dd.Cantidad-dd.CantidadAsignada)*dd.FactorInvProyectado)*$FACTORFECHAP$),0) StockP, \" &
              " coalesce(Sum((dd.Cantidad*dd.FactorInventario+(dd.Cantidad-dd.CantidadAsignada)*dd.FactorInvProyectado)),0) StockPFuturo \" &
              " ,$Stockminimo$   \" &
              "FROM DocumentoD dd , documento d" &
              " \WHERE dd.Empresa='$EMPRESA$' and dd.Producto='$PRODUCTO$' And d.empresa = dd.Empresa and d.tipodocto = dd.tipodocto and d.correlativo = dd.correlativo  " &
              " \and (dd.FactorInventario<>0 or (dd.FactorInvProyectado<>0 and dd.Cantidad>dd.CantidadAsignada))" &
              " \and not (dd.TipoDocto='$TIPODOCTO$' and dd.Correlativo=$CORRELATIVO$)" &
              " \ and d.fecha>= '$FechaApertura$' and d.vigencia <> 'A' and d.aprobacion = 'S' And ( d.Vigencia <> 'N' or dd.Factorinventario <> 0) " &
              " $Serie$ $Lote$ $FechaVcto$ $Bodega$ $Ubicacion$ " &
              " $Agrupa$ "

        If serie <> "" Then
            sql = Replace(sql, "$Serie$", " and dd.serie = @serie ")
        Else
            sql = Replace(sql, "$Serie$", " ")
        End If

        If lote <> "" Then
            sql = Replace(sql, "$Lote$", " and dd.lote = @lote ")
        Else
            sql = Replace(sql, "$Lote$", " ")
        End If

        ' A fechavcto of 01/01/1900 means no expiry filter; the same value stands for "no date" in
        ' the other date filters of this class.
        If fechavcto <> "01/01/1900" Then
            sql = Replace(sql, "$FechaVcto$", " and dd.fechavcto ='" & FunGeneral.Vb2Sql(fechavcto, eTipoDato.Fecha) & "' ")
        Else
            sql = Replace(sql, "$FechaVcto$", " ")
        End If

        If bodega <> "" Then
            sql = Replace(sql, "$Bodega$", " and dd.bodega ='" & FunGeneral.Vb2Sql(bodega, eTipoDato.String) & "' ")
        Else
            sql = Replace(sql, "$Bodega$", " ")
        End If

        If Ubicacion <> "" Then
            sql = Replace(sql, "$Ubicacion$", " and dd.ubicacion ='" & FunGeneral.Vb2Sql(Ubicacion, eTipoDato.String) & "' ")
        Else
            sql = Replace(sql, "$Ubicacion$", " ")
        End If

        ' $Stockminimo$ is expanded first, so the product, warehouse and company markers inside
        ' its subquery are filled by the replacements that follow.
        sql = Replace(sql, "$Stockminimo$", sqlStockMinimo)
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sql = Replace(sql, "'$Producto$'", "@producto")
        sql = Replace(sql, "'$Bodega$'", "@bodega")
        sql = Replace(sql, "'$TipoDocto$'", "@tipodocto")
        ' The correlative is a Long and is written into the text as a number.
        sql = Replace(sql, "$Correlativo$", correlativo)

        ' The date factors are inserted before $FECHA$ is filled, because they introduce that
        ' marker. A line dated on or before fecha gets factor 1.0 and a later one gets 0, so 5
        ' units dated after fecha count in StockFuturo but not in Stock.
        sql = Replace(sql, "$FACTORFECHA$", "(CASE When dd.Fecha <= '$FECHA$' then 1.0 Else 0 End)")
        sql = Replace(sql, "$FACTORFECHAP$", "(CASE When dd.FechaEntrega <= '$FECHA$' then 1.0 Else 0 End)")
        sql = Replace(sql, "$FECHA$", FunGeneral.Vb2Sql(fecha, eTipoDato.Fecha))

        sql = Replace(sql, "$Agrupa$", IIf(Ubicacion <> "", "Group by dd.ubicacion", " "))

        sql = Replace(sql, "$FechaApertura$", FunGeneral.Vb2Sql(fechaApertura, eTipoDato.Fecha))

        ' Single backslashes become line breaks last, after every marker has been replaced.
        sql = Replace(sql, "\", vbNewLine)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@serie", If(serie, ""))
        vSql.AddParameter("@lote", If(lote, ""))
        vSql.AddParameter("@producto", If(Producto, ""))
        vSql.AddParameter("@bodega", If(bodega, ""))
        vSql.AddParameter("@tipodocto", If(TipoDocto, ""))

        Reader = vSql.ExecuteSql()

        If IsNothing(Reader) = False Then
            ' Only the first row is read. Producto, fecha and bodega are copied from the arguments
            ' rather than from the result.
            If Reader.Read Then
                stock.Producto = Producto
                stock.Stock = FunGeneral.Sql2Vb(Reader("stock"), eTipoDato.decimales)
                stock.StockFuturo = FunGeneral.Sql2Vb(Reader("stockFuturo"), eTipoDato.decimales)
                stock.StockP = FunGeneral.Sql2Vb(Reader("stockP"), eTipoDato.decimales)
                stock.StockPFuturo = FunGeneral.Sql2Vb(Reader("stockPFuturo"), eTipoDato.decimales)
                stock.fecha = fecha
                stock.StockMinimo = FunGeneral.Sql2Vb(Reader("stockMinimo"), eTipoDato.decimales)
                stock.Bodega = bodega
                Reader.Close()
                Return ReturnOk
            Else
                Reader.Close()
                Return ReturnVac
            End If
        Else
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' In EsSap mode, lists alternative products for Producto from PRODALTERNATIVOSSAP, with stock,
    ''' warehouse and match value, after clearing DtGrAlternativos; otherwise the command text is
    ''' empty.
    ''' </summary>
    Public Function LoadAlternativos(ByVal Producto As String, ByVal bodega As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrAlternativos.Clear()


        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "  select PRODALTERNATIVO, DESCRIPCION , STOCK , BODEGA, DESCALTERNATIVO, MATCH from PRODALTERNATIVOSSAP  where Origitem = '$PRODUCTO$'  "
        Else
            sql = ""
        End If


        If Not bodega = "" Then
            sql = Replace(sql, "$Bodega$", " and bodega = @bodega")
        Else
            sql = Replace(sql, "$Bodega$", "")
        End If

        sql = Replace(sql, "'$PRODUCTO$'", "@producto")

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@producto", If(Producto, ""))
        vSql.AddParameter("@bodega", If(bodega, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' In EsSap mode, lists the series and quantities of Producto from the series table after
    ''' clearing DtGrSeries; otherwise the command text is empty.
    ''' </summary>
    Public Function LoadSeries(ByVal Producto As String, ByVal bodega As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrSeries.Clear()

        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "  select Serie, cantidad from series  where producto = '$PRODUCTO$'  "
        Else
            sql = ""
        End If


        sql = Replace(sql, "'$PRODUCTO$'", "@producto")

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@producto", If(Producto, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Same shape as LoadSeries, but for lots. It clears DtGrLotes and, in EsSap mode, returns lote
    ''' and cantidad plus a cantidadS column that always starts at 0.
    ''' </summary>
    Public Function LoadLotes(ByVal Producto As String, ByVal bodega As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrLotes.Clear()


        If ParamGeneralesComercialERP.EsSap = True Then
            sql = "  select lote, cantidad, 0 'cantidadS' from lotes  where producto = '$PRODUCTO$'  "
        Else
            sql = ""
        End If

        sql = Replace(sql, "'$PRODUCTO$'", "@producto")

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@producto", If(Producto, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
#End Region

    ''' <summary>
    ''' Lists series and lot balances of a product per expiry date, warehouse and location. It
    ''' leaves out the document being edited and lines before Fechaapertura, keeps only positive
    ''' balances, and orders by expiry, then series and lot. Only the non-EsSap path builds a query.
    ''' factori 0 sums real movements and honours a Lote filter; any other factori adds unassigned
    ''' projected quantities and honours a location filter.
    ''' </summary>
    Public Function LoadSerieLotes(ByVal Tipo As String, ByVal Producto As String, ByVal bodega As String, ByVal ubicacion As String, ByVal Tipodocto As String, ByVal Correlativo As Long, ByVal factori As Integer, ByVal Fechaapertura As Date, ByVal Lote As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String = ""
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        ParamGeneralesComercialERP.DtGrSerieLotes.Clear()

        If ParamGeneralesComercialERP.EsSap = True Then
        Else
            If factori = 0 Then
                ' Example: a lot with +10 and -3 lines has stock and Saldo 7 and is listed; one
                ' with +5 and -5 sums to 0 and HAVING drops it.
                sql = "SELECT serie, Lote, Sum(Cantidad*FactorInventario) stock,0 CantidadS, " &
                      " FechaVcto,Bodega, Ubicacion, " &
                      " Sum(Cantidad*FactorInventario) Saldo" &
                      " FROM DocumentoD " &
                      "WHERE Empresa='$EMPRESA$' and Producto='$PRODUCTO$' $TieneLote$ " &
                      " $WHEREBODEGA$ and FactorInventario<>0 and Vigente not in ('A','P')" &
                      " and fecha>='$FECHAAPERTURA$' and not (TipoDocto='$TIPODOCTO$' and Correlativo=$CORRELATIVO$) " &
                      "GROUP BY Serie, Lote, FechaVcto, Bodega, Ubicacion " &
                      "HAVING Sum(Cantidad * FactorInventario) > 0  " &
                      "ORDER BY FechaVcto, Serie, Lote"
            Else
                sql = "SELECT serie, Lote, " &
                      "Sum(Cantidad*FactorInventario+(Cantidad-CantidadAsignada)*FactorInvProyectado) stock, " &
                      "0 CantidadS , FechaVcto, Bodega, Ubicacion, " &
                      "Sum(Cantidad*FactorInventario+(Cantidad-CantidadAsignada)*FactorInvProyectado) Saldo" &
                      " FROM DocumentoD WHERE Empresa='$EMPRESA$' and Producto='$PRODUCTO$' $WHEREBODEGA$ $WHEREUBIC$ " &
                      " and (FactorInventario <> 0 or (FactorInvProyectado<>0 and Cantidad>CantidadAsignada) ) and Vigente not in ('A','P')" &
                      " and fecha>='$FECHAAPERTURA$' and not (TipoDocto='$TIPODOCTO$' and Correlativo=$CORRELATIVO$ ) " &
                      "GROUP BY Serie, Lote, FechaVcto, Bodega, Ubicacion " &
                      "HAVING Sum(Cantidad*FactorInventario+(Cantidad-CantidadAsignada)*FactorInvProyectado) > 0 " &
                      "ORDER BY FechaVcto, Serie, Lote "
            End If

        End If


        sql = Replace(sql, "$Serie$", IIf(Tipo = "SerieLote", "Serie,", ""))
        ' The quoted product marker becomes @producto first, so the bare $PRODUCTO$ replacement
        ' that follows finds nothing left in these templates.
        sql = Replace(sql, "'$PRODUCTO$'", "@producto")
        sql = Replace(sql, "$EMPRESA$", ParamGeneralesComercialERP.Empresa)
        sql = Replace(sql, "$FECHAAPERTURA$", FunGeneral.Vb2Sql(Fechaapertura, eTipoDato.Fecha))
        sql = Replace(sql, "$PRODUCTO$", Producto)
        ' $TieneLote$ expands to a clause carrying '$Lote$', which the next line turns into @lote;
        ' the two steps must stay in this order.
        sql = Replace(sql, "$TieneLote$", IIf(Lote <> "", " and Lote='$Lote$' ", " "))
        sql = Replace(sql, "'$Lote$'", "@lote")
        sql = Replace(sql, "'$TIPODOCTO$'", "@tipodocto")
        sql = Replace(sql, "$CORRELATIVO$", Correlativo)
        ' The location filter is applied only together with a warehouse; without a bodega, both
        ' markers are cleared.
        If bodega <> "" Then
            sql = Replace(sql, "$WHEREBODEGA$", "and Bodega='$BODEGA$' ")
            sql = Replace(sql, "'$BODEGA$'", "@bodega")
            If ubicacion <> "" Then
                sql = Replace(sql, "$WHEREUBIC$", "and Ubicacion='$UBICACION$' ")
                sql = Replace(sql, "'$UBICACION$'", "@ubicacion")
            Else
                sql = Replace(sql, "$WHEREUBIC$", "")
            End If
        Else
            sql = Replace(sql, "$WHEREBODEGA$", "")
            sql = Replace(sql, "$WHEREUBIC$", "")
        End If

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@producto", If(Producto, ""))
        vSql.AddParameter("@lote", If(Lote, ""))
        vSql.AddParameter("@tipodocto", If(Tipodocto, ""))
        vSql.AddParameter("@bodega", If(bodega, ""))
        vSql.AddParameter("@ubicacion", If(ubicacion, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    'LeerDotrasC indica si se leen tambien los documentos no emitidos de otras cajas
    Public Function LoadDocumentos(ByVal Usuario As String, ByVal TipoDocto As String, ByVal FechaIni As Date, ByVal fechaFin As Date, ByVal NumeroIni As String, ByVal NumeroFin As String, ByVal caja As String, ByVal TipoDoctos As String, ByVal IdApertura As Long, ByVal Lp As Long, ByVal LeerDotrasC As Boolean) As Char

        ' Lists the documents of the given caja and IdApertura whose type the user may see through
        ' tipodocumentoseg, where Usr '*' grants a type to everyone. Optional filters cover type,
        ' list of types, dates and numbers. With LeerDotrasC it also unions unissued documents of
        ' other cajas and orders by Numero, Fecha and IdCtaCte. Otherwise it orders by type,
        ' account and number.
        Dim dts As DataSet
        Dim AuxLp As String
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        ' DtGrDoctos is cleared only when it exists; the result itself goes to ReturnDS.
        If Not ParamGeneralesComercialERP.DtGrDoctos Is Nothing Then
            ParamGeneralesComercialERP.DtGrDoctos.Clear()
        End If


        sql = "SELECT   " & _
                "TipoDocto, " & _
                "Numero, " & _
                "IdCtaCte, " & _
                "Fecha, " & _
                "FechaVcto, " & _
                "Total, " & _
                "Aprobacion, " & _
                "Vigencia, " & _
                "Emitido, " & _
                "PeriodoLibro, " & _
                "Correlativo, " & _
                "caja, Vendedor, Moneda, TotalIngreso " & _
            "FROM Documento WITH (NOLOCK) " & _
            "WHERE " & _
                "Empresa='$Empresa$' " & _
                " and tipodocto in " & _
                "(Select Tipodocto from tipodocumentoseg where empresa='$Empresa$' " & _
                "and Usr in ('$USR$', '*')) " & _
                "  and caja = '$Caja$' and idapertura =$IdApertura$ " & _
                "$TipoDoctosPV$ " & _
                " $TipoDocto$ $FechaIni$ $FechaFin$ $NumeroIni$ $NumeroFin$  " & _
            " "

        If LeerDotrasC Then
            sql &= " Union " & _
                    " SELECT  " & _
                        "TipoDocto, " & _
                        "Numero, " & _
                        "IdCtaCte, " & _
                        "Fecha, " & _
                        "FechaVcto, " & _
                        "Total, " & _
                        " Aprobacion, " & _
                        "Vigencia, " & _
                        "Emitido, " & _
                        "PeriodoLibro, " & _
                        "Correlativo, " & _
                         " caja, Vendedor, Moneda, TotalIngreso " & _
                    " FROM Documento WITH (NOLOCK) " & _
                    " WHERE Empresa='$Empresa$' " & _
                      "  and tipodocto in  " & _
                        "(Select Tipodocto from tipodocumentoseg where empresa='$Empresa$' " & _
                        "and Usr in ('$USR$', '*')) " & _
                    " and  coalesce(caja,'') <> '' and emitido='N' and caja <> '$Caja$'" & _
                    "  $TipoDoctosPV$ " & _
                    " $TipoDocto$  $FechaIni$ $FechaFin$ $NumeroIni$ $NumeroFin$  " & _
                    "order by 2,4,3 "
        Else
            ' Here the ORDER BY follows the single SELECT. In the union it is attached to the
            ' second branch and orders the combined result.
            sql &= "  ORDER BY TipoDocto, CtaCte, Numero   "
        End If

        ' ParametrizarLista parses TipoDoctos into bound parameters or numbers. A malformed list
        ' returns ReturnErr, with ReturnDS set to Nothing, before any query runs.
        If TipoDoctos <> "" Then
            Dim listaTipoDoctos As String = ParametrizarLista(vSql, TipoDoctos, "ltdoc")
            If listaTipoDoctos Is Nothing Then
                ReturnDS = Nothing
                Return ReturnErr
            End If
            sql = Replace(sql, "$TipoDoctosPV$", "And Tipodocto in (" & listaTipoDoctos & ") ")
        Else
            sql = Replace(sql, "$TipoDoctosPV$", " ")
        End If


        ' Every filter marker appears in both union branches, and Replace fills all occurrences,
        ' so both halves get the same filters.
        If TipoDocto <> "" Then
            sql = Replace(sql, "$TipoDocto$", " and tipodocto = @tipodocto")
        Else
            sql = Replace(sql, "$TipoDocto$", "")
        End If

        ' A date of 01/01/1900 means no bound; any other date is written into the text through the
        ' Fecha rule.
        If FechaIni <> "01/01/1900" Then
            sql = Replace(sql, "$FechaIni$", " and fecha >= '" & FunGeneral.Vb2Sql(FechaIni, eTipoDato.Fecha) & "'")
        Else
            sql = Replace(sql, "$FechaIni$", "")
        End If

        If fechaFin <> "01/01/1900" Then
            sql = Replace(sql, "$FechaFin$", " and fecha <= '" & FunGeneral.Vb2Sql(fechaFin, eTipoDato.Fecha) & "'")
        Else
            sql = Replace(sql, "$FechaFin$", "")
        End If

        If NumeroIni <> "" Then
            sql = Replace(sql, "$NumeroIni$", " and numero >= @numeroini")
        Else
            sql = Replace(sql, "$NumeroIni$", "")
        End If

        If NumeroFin <> "" Then
            sql = Replace(sql, "$NumeroFin$", " and numero <= @numerofin")
        Else
            sql = Replace(sql, "$NumeroFin$", "")
        End If

        If (Lp <> 0) Then
            AuxLp = ",lp.Valor LPPrecio, lp.Moneda LPMoneda, " & _
                    "lp.PorcMaxDesc LPMaxDesc, lp.PorcMaxDesc1 LPMaxDesc1 , " & _
                    "lp.PorcMaxDesc2 LPMaxDesc2, lp.PorcMaxDesc3 LPMaxDesc3 , " & _
                    "lp.PorcMaxDesc4 LPMaxDesc4, lp.PorcMaxDesc5 LPMaxDesc5, " & _
                    "lp.Intervalo Intervalo, " & _
                    "Lp.PorcentajeInt,  Lp.Cantidad CantidadVol, " & _
                    "Lp.Tipo TipoVol, Lp.ValorC ValorCVol, "

            sql = Replace(sql, "$LPFIELD$", FunGeneral.Vb2Sql(AuxLp, eTipoDato.String))

            sql = Replace(sql, "$LPFROM$", ", ListaPrecioD lp ")

            sql = Replace(sql, "$LPWHERE$", vbNewLine & "and d.Empresa =(+) lp.Empresa " & _
                                            " and d.Producto =(+) lp.Producto and $IDLISPRECIO$ =[+] lp.IdLisPrecio " & _
                                            " and d.FechaVigencialp =(+) lp.FechaVigencia ")

            sql = Replace(sql, "$IDLISPRECIO$", FunGeneral.Vb2Sql(Lp, eTipoDato.Correlativo))
        Else
            sql = Replace(sql, "$LPFIELD$", ",0 LPPrecio, '' LPMoneda, " & _
                                            "0 LPMaxDesc," & _
                                            "0 LPMaxDesc1," & _
                                            "0 LPMaxDesc2," & _
                                            "0 LPMaxDesc3," & _
                                            "0 LPMaxDesc4," & _
                                            "0 LPMaxDesc5," & _
                                            "0 AS 'INTERVALO',0 AS 'PORCENTAJEINT', 0 CantidadVol, '' TipoVol, 0 ValorCVol, ")
            sql = Replace(sql, "$LPFROM$", "")
            sql = Replace(sql, "$LPWHERE$", "")
        End If

        sql = Replace(sql, "'$USR$'", "@usr")

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        ' IdApertura is a Long and goes into the text as a number, while caja and the user are
        ' bound as @caja and @usr.
        sql = Replace(sql, "$IdApertura$", IdApertura)

        sql = Replace(sql, "'$Caja$'", "@caja")

        sql = Replace(sql, "$Documento$", FunGeneral.Documento(ParamGeneralesComercialERP.EsSap))


        sqlStr.Append(sql)
        vSql.TimeOut(2500)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@tipodocto", If(TipoDocto, ""))
        vSql.AddParameter("@numeroini", If(NumeroIni, ""))
        vSql.AddParameter("@numerofin", If(NumeroFin, ""))
        vSql.AddParameter("@usr", If(Usuario, ""))
        vSql.AddParameter("@caja", If(caja, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Lists valid, approved, non-annulled documents that still have open detail lines: lines with
    ''' secuencia above 0 where CantidadAsignada is below Cantidad or, with DSimple, MontoAsignado
    ''' is below Subtotal. Each row carries the CtaCte account, of type CLIENTE or proveedor
    ''' according to the document type, and the number of the referenced document. Only types the
    ''' user may see are included, and only when the type's Emision matches the document's Emitido,
    ''' with null taken as 'N'.
    ''' </summary>
    Public Function LoadDocumentosPendientes(ByVal Usuario As String, ByVal TipoDocto As String, ByVal FechaIni As Date, ByVal fechaFin As Date, ByVal tCtaCtes As String, ByVal tNroIni As String, ByVal tNroFin As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        If Not ParamGeneralesComercialERP.DtGrDoctos Is Nothing Then
            ParamGeneralesComercialERP.DtGrDoctos.Clear()
        End If

        sql = " SELECT  " & _
                " d.TipoDocto Tipo, d.Numero, d.IdCtaCte IdCuentaCte ,C.CodLegal CodigoLegal , C.RazonSocial  , d.Fecha, d.FechaVcto, d.Total, d.Aprobacion " & _
                " , d.Vigencia, d.Emitido,d.Centraliza Centralizado,d.Costeo Costeado , d.PeriodoLibro Periodo, d.Correlativo,d.Bodega,d.Local,d.CentroCosto,d.Comprador " & _
                " ,d.Vendedor,d.Moneda,d.Comentario1 Observaciones,d.TotalIngreso, C.AgruparDoctoSig,  d.RefTipoDocto, d.RefCorrelativo, " & _
                "(SELECT Numero FROM DOCUMENTO WHERE EMPRESA = '$Empresa$' AND TipoDocto = d.RefTipoDocto AND Correlativo = d.RefCorrelativo) RefNumero " & _
                "FROM  TipoDocumento T INNER JOIN   Documento d " & _
                " ON T.empresa=d.empresa and T.tipodocto=d.TipoDocto" & _
                " $JOINC$ CtaCte C on C.Empresa='$Empresa$' AND  C.ctacte =d.IdCtaCte and c.tipoctacte =( case when t.cliente  = 'S' then 'CLIENTE'  else case when t.proveedor  = 'S' then 'proveedor' end end )  " & _
                " WHERE d.Empresa='$Empresa$' and d.Vigencia='S' and d.Aprobacion='S' " & _
                " and d.tipodocto in (Select Tipodocto from tipodocumentoseg where empresa='$Empresa$' " & _
                " and Usr in ('$USR$', '*')) " & _
                "    $TipoDocto$ $FechaIni$ $FechaFin$ "

        ' The open-line subquery is restricted to @tipodocto, so correlatives are compared within
        ' the requested document type.
        If Not DSimple Then
            sql = sql & " and correlativo in (select correlativo from documentod where empresa='$Empresa$' and tipodocto=@tipodocto " & _
                         " and cantidadasignada<cantidad and secuencia>0  group by Correlativo )   "
        Else
            sql = sql & " and correlativo in (select correlativo from documentod where empresa='$Empresa$' and tipodocto=@tipodocto " & _
                        " and montoasignado<subtotal and secuencia>0  group by Correlativo )   "

        End If

        ' coalesce on both sides makes a null Emision match a null or 'N' Emitido.
        sql &= " and T.Empresa='$Empresa$'  and coalesce(T.Emision,'N')=coalesce(D.Emitido,'N')  and d.vigencia<>'A'"


        ' The ctacte list is parsed into parameters; an invalid list ends the call with ReturnErr
        ' and ReturnDS set to Nothing.
        If tCtaCtes <> "" Then
            Dim listaCtaCtes As String = ParametrizarLista(vSql, tCtaCtes, "lcta")
            If listaCtaCtes Is Nothing Then
                ReturnDS = Nothing
                Return ReturnErr
            End If
            sql = sql & " and C.ctacte in ( " & listaCtaCtes & " ) "
        End If
        If tNroIni <> "" Then
            sql = sql & " and d.numero >=@nroini "
        End If
        If tNroFin <> "" Then
            sql = sql & " and d.numero <=@nrofin "
        End If


        sql = sql & " "

        sql = sql & " ORDER BY d.TipoDocto, d.CtaCte, d.Numero "

        If TipoDocto <> "" Then
            sql = Replace(sql, "$TipoDocto$", " and d.tipodocto = @tipodocto")
        Else
            sql = Replace(sql, "$TipoDocto$", "")
        End If

        If FechaIni <> "01/01/1900" Then
            sql = Replace(sql, "$FechaIni$", " and fecha >= '" & FunGeneral.Vb2Sql(FechaIni, eTipoDato.Fecha) & "'")
        Else
            sql = Replace(sql, "$FechaIni$", "")
        End If

        If fechaFin <> "01/01/1900" Then
            sql = Replace(sql, "$FechaFin$", " and fecha <= '" & FunGeneral.Vb2Sql(fechaFin, eTipoDato.Fecha) & "'")
        Else
            sql = Replace(sql, "$FechaFin$", "")
        End If

        ' Without a ctacte list, the account join is LEFT, so documents with no matching account
        ' still appear with blank account fields. With a list it is INNER, so only the listed
        ' accounts remain.
        sql = Replace(sql, "$JOINC$", IIf(Len(tCtaCtes) = 0, " LEFT JOIN ", " INNER JOIN "))
        sql = Replace(sql, "'$USR$'", "@usr")

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sql = Replace(sql, "$Documento$", FunGeneral.Documento(ParamGeneralesComercialERP.EsSap))

        sqlStr.Append(sql)
        vSql.TimeOut(2500)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@tipodocto", If(TipoDocto, ""))
        vSql.AddParameter("@nroini", If(tNroIni, ""))
        vSql.AddParameter("@nrofin", If(tNroFin, ""))
        vSql.AddParameter("@usr", If(Usuario, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Checks whether one document, given by TipoDocto and Correlativo, is still pending by the
    ''' same open-line rule as LoadDocumentosPendientes. The result goes into VerifOK and the return
    ''' code; ReturnDS is not touched, while DtGrDoctos is cleared.
    ''' </summary>
    Public Function VerificarDoctoPendiente(ByVal Usuario As String, ByVal TipoDocto As String, ByVal Correlativo As String) As Char

        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        If Not ParamGeneralesComercialERP.DtGrDoctos Is Nothing Then
            ParamGeneralesComercialERP.DtGrDoctos.Clear()
        End If

        sql = " SELECT  " & _
                " d.TipoDocto Tipo, " & _
                "d.Numero," & _
                " coalesce(d.IdCtaCte,'') IdCuentaCte ," & _
                "coalesce(C.CodLegal,'') CodigoLegal , " & _
                "coalesce(C.RazonSocial,'') RazonSocial  , " & _
                "d.Fecha, " & _
                "d.FechaVcto, " & _
                "d.Total, " & _
                "d.Aprobacion  , " & _
                "d.Vigencia, d.Emitido," & _
                "d.Centraliza Centralizado," & _
                "d.Costeo Costeado , " & _
                "d.PeriodoLibro Periodo, " & _
                "d.Correlativo," & _
                "d.Bodega,d.Local," & _
                "d.CentroCosto," & _
                "d.Comprador  ,d.Vendedor," & _
                "d.Moneda," & _
                "d.Comentario1 Observaciones," & _
                "d.TotalIngreso," & _
                " coalesce(C.AgruparDoctoSig,'N') AgruparDoctoSig," & _
                "d.correlativo," & _
                "'' DoctoCreado " & _
                " FROM " & _
                "Documento d " & _
                "left join CtaCte C  on C.Empresa='$Empresa$' and C.ctacte =d.IdCtaCte  " & _
                " WHERE d.Empresa='$Empresa$'  " & _
                " and d.tipodocto in (Select Tipodocto from tipodocumentoseg where empresa='$Empresa$' " & _
                " and Usr in ('$USR$', '*'))  " & _
                "    $TipoDocto$ $Correlativo$ "

        If Not DSimple Then
            sql = sql & " and correlativo in (select correlativo from documentod where empresa='$Empresa$' and tipodocto=@tipodocto " & _
                         " and cantidadasignada<cantidad and secuencia>0 $Correlativo$  " & _
                         " group by Correlativo )   "
        Else
            sql = sql & " and correlativo in (select correlativo from documentod where empresa='$Empresa$' and tipodocto=@tipodocto " & _
                        " and montoasignado<subtotal and secuencia>0  group by Correlativo )   "
        End If

        sql = sql & " ORDER BY d.TipoDocto, d.CtaCte, d.Numero "

        If TipoDocto <> "" Then
            sql = Replace(sql, "$TipoDocto$", " and d.tipodocto = @tipodocto")
        Else
            sql = Replace(sql, "$TipoDocto$", "")
        End If


        ' When Correlativo is given, both markers become @correlativo: the one in the main filter
        ' and, without DSimple, the one in the open-line subquery. The lowercase spelling in the
        ' other branch still matches through the case-insensitive Replace.
        If Correlativo <> "" Then
            sql = Replace(sql, "$Correlativo$", " and d.correlativo = @correlativo")
        Else
            sql = Replace(sql, "$correlativo$", "")
        End If


        sql = Replace(sql, "'$USR$'", "@usr")

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sql = Replace(sql, "$Documento$", FunGeneral.Documento(ParamGeneralesComercialERP.EsSap))

        sqlStr.Append(sql)
        vSql.TimeOut(2500)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@tipodocto", If(TipoDocto, ""))
        vSql.AddParameter("@correlativo", If(Correlativo, ""))
        vSql.AddParameter("@usr", If(Usuario, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                VerifOK = True
                Return ReturnOk
            Else
                VerifOK = False
                Return ReturnVac
            End If
        Else
            VerifOK = False
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Returns through fechaApertura the latest date of any document whose type class is 'Apertura
    ''' (i)'. The SQL substitutes 01/01/1900 when there is none, so a row always comes back. Returns
    ''' ReturnErr only when the reader is Nothing.
    ''' </summary>
    Public Function LoadFechaApertura(ByRef fechaApertura As Object) As Char
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = " select convert(datetime,coalesce((select top 1 fecha from documento where " & _
                " empresa ='$Empresa$'  " & _
                " and tipoDocto in (select tipoDocto from tipoDocumento where clase ='Apertura (i)' " & _
                "and empresa = '$Empresa$' ) " & _
                " group by fecha order by fecha desc),'01/01/1900')) Fecha "

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        Reader = vSql.ExecuteSql()

        If IsNothing(Reader) = False Then
            ' fechaApertura is an Object: it holds a converted date here and the text 01/01/1900
            ' in the fallback branch.
            If Reader.Read Then
                fechaApertura = FunGeneral.Sql2Vb(Reader("fecha"), eTipoDato.Fecha)
                Reader.Close()
                Return ReturnOk
            Else
                fechaApertura = "01/01/1900"
                Return ReturnOk
            End If
        Else
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Returns the company name from the CONFIG.EMPRESA 'RAZON' row, or an empty string when that
    ''' row is absent. Only the non-EsSap branch defines a query. On a failed query, the Char
    ''' ReturnErr comes back converted to the string "2".
    ''' </summary>
    Public Function LoadRazonSocialEmpresa() As String
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql, Razon As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        Razon = ""

        If ParamGeneralesComercialERP.EsSap = True Then
        Else
            sql = "SELECT Texto as RazonSocial FROM Gen_Tabcod WHERE empresa='$EMPRESA$' and tipo='CONFIG.EMPRESA' and codigo='RAZON' "
        End If

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        Reader = vSql.ExecuteSql()

        If IsNothing(Reader) = False Then
            If Reader.Read Then
                Razon = FunGeneral.Sql2Vb(Reader("RazonSocial"), eTipoDato.String)
                Reader.Close()
                Return Razon
            Else
                Reader.Close()
                Return Razon
            End If
        Else
            Return ReturnErr
        End If

    End Function

    '_________________________________________________________________________________________
    'function LoadConexionSap
    '_________________________________________________________________________________________
    Public Function LoadConexionSap(ByRef Empresasap As String) As Boolean
        ' Looks up the BD_SAPB1 entry in CONFIG.EMPRESA and returns its texto through Empresasap.
        ' Returns True only when the row exists; otherwise Empresasap is left unchanged.
        Dim vSql As New VSQL
        Dim rdrConexion As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        'obtiene Empresa sap
        sql = "SELECT Texto as Empresa FROM Gen_Tabcod WHERE empresa='$EMPRESA$' " & _
                " AND codigo='BD_SAPB1' and tipo='CONFIG.EMPRESA'  "
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConexion = vSql.ExecuteSql()

        If IsNothing(rdrConexion) = False Then
            If rdrConexion.Read Then
                Empresasap = FunGeneral.Sql2Vb((rdrConexion("empresa")), eTipoDato.String)
                rdrConexion.Close()
                Return True
            Else
                rdrConexion.Close()
                Return False
            End If
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Class-level caches filled by LoadContabAux: the uppercased CTACTE.CLIENTE and
    ''' CTACTE.PROVEEDOR modes and the client and supplier sequences. They persist between calls, so
    ''' a row missing on a later call leaves the earlier value in place.
    ''' </summary>
    Dim TAux, TAuxCli As String
    Dim AuxProv, AuxCli As Integer
    ''' <summary>
    ''' Runs two queries: the con_secaux sequences flagged 'C' for CLIENTE and PROVEEDOR, and the
    ''' CTACTE.* modes in CONFIG.COMERCIAL. It then hands back through pAux and pModoCent the pair
    ''' that matches pTipoCtaCte. Any other pTipoCtaCte leaves both ByRef arguments unchanged and
    ''' still returns ReturnOk.
    ''' </summary>
    Public Function LoadContabAux(ByVal pTipoCtaCte As String, ByRef pAux As Integer, Optional ByRef pModoCent As String = "") As Char

        Dim vSql As New VSQL
        Dim rdrConf As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)

        'Cargando Parametro de Tablas de Sistema
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "SELECT Secuencia, Tipo FROM con_secaux WHERE Empresa='$EMPRESA$' and Ind_Codigo_Valor='C' and Tipo in ('CLIENTE', 'PROVEEDOR')"
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql()

        If IsNothing(rdrConf) = False Then
            While rdrConf.Read
                ' Only CLIENTE and PROVEEDOR rows are queried, and their Secuencia values
                ' overwrite AuxCli and AuxProv.
                Select Case FunGeneral.Sql2Vb(rdrConf("Tipo"), eTipoDato.String)
                    Case "CLIENTE"
                        AuxCli = FunGeneral.Sql2Vb(rdrConf("Secuencia"), eTipoDato.Correlativo)
                    Case "PROVEEDOR"
                        AuxProv = FunGeneral.Sql2Vb(rdrConf("Secuencia"), eTipoDato.Correlativo)
                End Select
            End While
            rdrConf.Close()
        Else
            Return ReturnErr
        End If

        'Cargando Parametros de Empresa
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "SELECT Codigo, Texto FROM gen_tabcod WHERE Empresa='$EMPRESA$' and tipo='CONFIG.COMERCIAL' and Codigo in ('CTACTE.CLIENTE', 'CTACTE.PROVEEDOR') "
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        rdrConf = vSql.ExecuteSql()
        If IsNothing(rdrConf) = False Then
            While rdrConf.Read
                Select Case FunGeneral.Sql2Vb(rdrConf("Codigo"), eTipoDato.String)
                    Case "CTACTE.CLIENTE"
                        ' UCase stores the mode in upper case, so a texto of 'auxiliar' is handed
                        ' back as 'AUXILIAR'.
                        TAuxCli = UCase(FunGeneral.Sql2Vb(rdrConf("Texto"), eTipoDato.String))
                    Case "CTACTE.PROVEEDOR"
                        TAux = UCase(FunGeneral.Sql2Vb(rdrConf("Texto"), eTipoDato.String))
                End Select
            End While
            rdrConf.Close()
        Else
            Return ReturnErr
        End If

        Select Case pTipoCtaCte
            Case "CLIENTE"
                pAux = AuxCli
                pModoCent = TAuxCli
            Case "PROVEEDOR"
                pAux = AuxProv
                pModoCent = TAux
        End Select

        Return ReturnOk
    End Function


    ''' <summary>
    ''' Loads price lists into ReturnDS. A blank caja gives every list of the company, ordered by
    ''' list and start date; otherwise only the lists linked to that caja through Cajas_lprecio.
    ''' </summary>
    Public Function LoadListasDePrecios(ByVal caja As String) As Char
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)


        If caja = "" Then
            sql = "SELECT * FROM ListaPrecio WHERE Empresa='$EMPRESA$' ORDER BY LisPrecio, Fec_Inicio"
        Else
            sql = "SELECT lp.* FROM Cajas_lprecio c , listaprecio Lp " & _
                    " WHERE c.empresa = '$EMPRESA$' " & _
                    " and c.caja= '$Caja$' and c.listaprecio = lp.lisprecio and c.empresa = lp.empresa ORDER BY listaprecio "
        End If

        sql = Replace(sql, "$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesComercialERP.Empresa, eTipoDato.String))
        sql = Replace(sql, "$Caja$", FunGeneral.Vb2Sql(caja, eTipoDato.String))

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Fills the ListasDePrecios items with validity dates, hours, net-price flag and id, and
    ''' re-keys them by LisPrecio. Two rows for the same list, such as two start dates, make Add
    ''' throw on the repeated key.
    ''' </summary>
    Public Sub CargarColeccionListasDePrecios(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1


        For Each dr In dt.Rows

            ParametroLP = ParamGeneralesComercialERP.ListasDePrecios.Item(i)
            ParametroLP.LisPrecio = FunGeneral.Sql2Vb(dr("LisPrecio"), eTipoDato.String)
            ParametroLP.Fec_Inicio = FunGeneral.Sql2Vb(dr("Fec_Inicio"), eTipoDato.Fecha)
            ParametroLP.Fec_Final = FunGeneral.Sql2Vb(dr("Fec_Final"), eTipoDato.Fecha)
            ParametroLP.PrecioNeto = FunGeneral.Sql2Vb(dr("PrecioNeto"), eTipoDato.Boolean)
            ParametroLP.IdLisPrecio = FunGeneral.Sql2Vb(dr("IdLisPrecio"), eTipoDato.Correlativo)
            ParametroLP.Hora_Inicio = FunGeneral.Sql2Vb(dr("Hora_Inicio"), eTipoDato.String)
            ParametroLP.Hora_Final = FunGeneral.Sql2Vb(dr("Hora_Final"), eTipoDato.String)
            ParametroLP.ReqHora = FunGeneral.Sql2Vb(dr("RequiereHora"), eTipoDato.Boolean)
            ParametroLP.DescNoSupervisado = FunGeneral.Sql2Vb(dr("DescSupervisor"), eTipoDato.Boolean)
            i = i + 1

            ParamGeneralesComercialERP.ListasDePrecios.Add(ParametroLP, ParametroLP.LisPrecio)

        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.ListasDePrecios.Remove(1)
        Next
    End Sub
    ''' <summary>
    ''' Loads the CONFIG.TABDOC entries that describe the analysis, cost-centre, seller,
    ''' account-type and zone tables: code, title, check flag and table name. Tipo is Texto5
    ''' (default 'String') when Texto1 is 'N', and 'String' otherwise.
    ''' </summary>
    Public Function Loadtabcod()
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        ' For codes that start with Analisis, the substring from position 9 is what follows those
        ' eight letters. Analisis3 (3) and Analisis12 (12) are therefore taken and other suffixes
        ' are not; AnalisisE codes are included by their own condition.
        sql = "select c.codigo,c.texto2 'Title', c.Texto1 ClaseCheck , c.Texto NomTabla , case texto1 when 'N' then isnull(Texto5,'String') else 'String'end 'Tipo' " & _
            " from gen_tabcod c where  c.empresa = '$Empresa$' and c.Tipo = 'CONFIG.TABDOC' and (c.codigo like ( 'AnalisisE%') or c.codigo like ( 'CCOSTO') or c.codigo like ( 'VENDEDOR') or c.codigo like ( 'tipocta') or c.codigo like ( 'zona') or c.codigo like ( 'analisis') " & _
            " or  (c.codigo like ('Analisis%') and  (isnumeric (substring(c.Codigo, 9,2))) <> 0) )"
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Loads every con_secaux row of the company, ordered by Ind_Codigo_Valor and secuencia, for
    ''' CargarColeccionTabDocContab.
    ''' </summary>
    Public Function LoadtabcodContab()
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)
        sql = "SELECT * FROM con_secaux WHERE empresa = '$Empresa$' order by ind_codigo_valor, secuencia"
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function
    Public Function LoadtabcodValues(ByVal tabla As String)
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet
        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = "SELECT Codigo Clase FROM gen_tabcod WHERE empresa = '$EMPRESA$' and Tipo = '$Tabla$' " & _
              " and not isnull(Vigencia, '') = 'N' ORDER BY 1 "
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)
        sql = Replace(sql, "'$Tabla$'", "@tabla")

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@tabla", If(tabla, ""))
        dts = vSql.GetDataSet

        If IsNothing(dts) = False Then
            If dts.Tables(0).Rows.Count > 0 Then
                ReturnDS = dts
                Return ReturnOk
            Else
                ReturnDS = dts
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Fills the Tabcod items from Loadtabcod rows and re-keys them by code. A numbered analysis
    ''' code with an empty title gets a generated title, so Analisis12 becomes "Análisis 12".
    ''' </summary>
    Public Sub CargarColeccionTabDoc(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        Dim Num As Integer
        For Each dr In dt.Rows
            ParametrosTabDoc = ParamGeneralesComercialERP.Tabcod.Item(i)

            ParametrosTabDoc.Codigo = FunGeneral.Sql2Vb(dr("codigo").ToString, eTipoDato.String)
            ParametrosTabDoc.titulo = FunGeneral.Sql2Vb(dr("title").ToString, eTipoDato.String)

            ' InStr ignores case here, so the test matches any code containing Analisis except the
            ' plain code and the AnalisisE family.
            If InStr(ParametrosTabDoc.Codigo, "Analisis") <> 0 And ParametrosTabDoc.Codigo <> "Analisis" And InStr(ParametrosTabDoc.Codigo, "AnalisisE") = 0 Then
                ParametrosTabDoc.titulo = FunGeneral.Sql2Vb(dr("title").ToString, eTipoDato.String)
                If ParametrosTabDoc.titulo = "" Then
                    ' Mid from position 9 takes the suffix after the eight letters of Analisis and
                    ' converts it to the Integer Num.
                    Num = Mid(ParametrosTabDoc.Codigo, 9, Len(ParametrosTabDoc.Codigo))
                    ParametrosTabDoc.titulo = "Análisis " & Num
                End If

            End If

            ParametrosTabDoc.Tabla = FunGeneral.Sql2Vb(dr("NomTabla").ToString, eTipoDato.String)
            ParametrosTabDoc.check = FunGeneral.Sql2Vb(dr("ClaseCheck").ToString, eTipoDato.Boolean)
            ParametrosTabDoc.TipoDato = FunGeneral.Sql2Vb(dr("Tipo").ToString, eTipoDato.String)
            i = i + 1

            ParamGeneralesComercialERP.Tabcod.Add(ParametrosTabDoc, ParametrosTabDoc.Codigo)
        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.Tabcod.Remove(1)
        Next

    End Sub

    ''' <summary>
    ''' Fills the TabcodContab items from con_secaux rows and keys each one by Ind_Codigo_Valor
    ''' followed by secuencia, so a 'C' row with secuencia 2 is keyed "C2". The originals are then
    ''' removed, as in the other loaders.
    ''' </summary>
    Public Sub CargarColeccionTabDocContab(ByVal ds As DataSet)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        Dim Titulo As String
        For Each dr In dt.Rows
            ParametrosTabDoc = ParamGeneralesComercialERP.TabcodContab.Item(i)

            ParametrosTabDoc.Codigo = FunGeneral.Sql2Vb(dr("tipo").ToString, eTipoDato.String)
            ParametrosTabDoc.titulo = FunGeneral.Sql2Vb(dr("titulo").ToString, eTipoDato.String)
            ParametrosTabDoc.Tabla = FunGeneral.Sql2Vb(dr("Codigo_valor").ToString, eTipoDato.String)
            ParametrosTabDoc.Secuencia = FunGeneral.Sql2Vb(dr("secuencia").ToString, eTipoDato.Entero)
            ParametrosTabDoc.TipoDato = FunGeneral.Sql2Vb(dr("Ind_Codigo_Valor").ToString, eTipoDato.String)

            Titulo = ParametrosTabDoc.TipoDato & ParametrosTabDoc.Secuencia

            i = i + 1

            ParamGeneralesComercialERP.TabcodContab.Add(ParametrosTabDoc, Titulo)
        Next

        For i = 1 To dt.Rows.Count
            ParamGeneralesComercialERP.TabcodContab.Remove(1)
        Next

    End Sub
    ''' <summary>
    ''' Writes each row's Clase into the Codigo of the existing valores entries of the Tabcod item
    ''' at indice, in row order. Nothing is added or removed, so valores must already hold at least
    ''' one entry per row.
    ''' </summary>
    Public Sub CargarColeccionTabDocValues(ByVal ds As DataSet, ByVal indice As Long)
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        Dim i As Integer = 1
        Dim pos As IGeneral
        For Each dr In dt.Rows

            pos = ParamGeneralesComercialERP.Tabcod.Item(indice).valores(i)
            pos.Codigo = FunGeneral.Sql2Vb(dr("clase").ToString, eTipoDato.String)
            i = i + 1
        Next

    End Sub
    ''' <summary>
    ''' Returns the database server's GetDate() through fecha, or the local Now if no row comes
    ''' back. Only a missing reader gives ReturnErr.
    ''' </summary>
    Public Function LoadFechaServidor(ByRef fecha As Date)
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = "SELECT GetDate() SysDate, CAST(1.5 as decimal(24,8)) K15"
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString

        Reader = vSql.ExecuteSql()

        If IsNothing(Reader) = False Then
            If Reader.Read Then
                fecha = FunGeneral.Sql2Vb(Reader("SysDate"), eTipoDato.Fecha)
                Reader.Close()
                Return ReturnOk
            Else
                fecha = Now
                Return ReturnOk
            End If
        Else
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Returns the latest APERTURA date in con_enccom through fecha, or the local Now when there is
    ''' none.
    ''' </summary>
    Public Function LoadFechaContab(ByRef fecha As Date)
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = "Select top 1 fecha from con_enccom where empresa = '$EMPRESA$' and proceso = 'APERTURA' Order by Fecha desc "
        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString

        Reader = vSql.ExecuteSql()

        If IsNothing(Reader) = False Then
            If Reader.Read Then
                fecha = FunGeneral.Sql2Vb(Reader("fecha"), eTipoDato.Fecha)
                Reader.Close()
                Return ReturnOk
            Else
                Reader.Close()
                fecha = Now
                Return ReturnOk
            End If
        Else
            Return ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Looks up the document type whose class is 'Ubicaciones (i)' and returns the first one found
    ''' through DoctoUb.
    ''' </summary>
    Public Function LoadDoctoUbicaciones(ByRef DoctoUb As String)
        Dim dts As DataSet
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder
        dts = New DataSet

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Trans)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)


        sql = "select tipodocto from tipodocumento where clase = 'Ubicaciones (i)' and empresa = '$EMPRESA$' "

        sql = Replace(sql, "$Empresa$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        Reader = vSql.ExecuteSql()

        If IsNothing(dts) = False Then
            If Reader.Read Then
                DoctoUb = FunGeneral.Sql2Vb(Reader("tipodocto"), eTipoDato.String)
                Reader.Close()
                Return ReturnOk
            Else
                Reader.Close()
            End If
        Else
            Return ReturnErr
        End If
    End Function
    ''' <summary>
    ''' Returns True when the company has any GEN_PAGOVTASCONTADO rows, the same rows LoadPagos uses
    ''' to mark blocked conditions, and False otherwise. It opens the connection without the class
    ''' transaction.
    ''' </summary>
    Public Function LoadClisBloqueado()
        Dim vSql As New VSQL
        Dim Reader As SqlDataReader
        Dim sql As String
        Dim cantidad As Double
        Dim sqlStr As New System.Text.StringBuilder

        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Nothing)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = " select count(*) as cantidad from Gen_tabcod where Empresa = '$EMPRESA$' " & _
            " and tipo = 'GEN_PAGOVTASCONTADO'"
        sql = Replace(sql, "$EMPRESA$", ParamGeneralesComercialERP.Empresa)
        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        Reader = vSql.ExecuteSql()

        If Reader.Read Then
            cantidad = FunGeneral.Sql2Vb(Reader("cantidad"), eTipoDato.decimales)
            Reader.Close()
            Reader = Nothing
            If cantidad = 0 Then
                Return False
            Else
                Return True
            End If

        Else
            Return False

        End If

    End Function

    Private Function ParametrizarLista(ByVal vSql As VSQL, ByVal lista As String, ByVal prefijo As String) As String
        Dim partes As New System.Collections.Generic.List(Of String)
        Dim pos As Integer = 0
        Dim largo As Integer = lista.Length
        Do
            While pos < largo AndAlso Char.IsWhiteSpace(lista(pos))
                pos += 1
            End While
            If pos >= largo Then Return Nothing
            ' The N prefix is skipped only when a quote follows it, so a bare N item falls through
            ' to the number check and fails there.
            If pos + 1 < largo AndAlso (lista(pos) = "N"c OrElse lista(pos) = "n"c) AndAlso lista(pos + 1) = "'"c Then pos += 1
            If lista(pos) = "'"c Then
                Dim valor As New StringBuilder
                Dim cerrado As Boolean = False
                pos += 1
                While pos < largo
                    If lista(pos) = "'"c Then
                        ' Two quotes in a row stand for one quote inside the value; a single quote
                        ' closes the value.
                        If pos + 1 < largo AndAlso lista(pos + 1) = "'"c Then
                            valor.Append("'"c)
                            pos += 2
                        Else
                            pos += 1
                            cerrado = True
                            Exit While
                        End If
                    Else
                        valor.Append(lista(pos))
                        pos += 1
                    End If
                End While
                If Not cerrado Then Return Nothing
                ' Names use the count of items so far, numbers included, so with prefix lprod the
                ' string in "5,'X'" becomes @lprod1.
                Dim nombre As String = "@" & prefijo & partes.Count.ToString
                vSql.AddParameter(nombre, valor.ToString)
                partes.Add(nombre)
            Else
                Dim inicio As Integer = pos
                While pos < largo AndAlso lista(pos) <> ","c
                    pos += 1
                End While
                Dim numero As String = lista.Substring(inicio, pos - inicio).Trim
                ' The pattern accepts an optional minus, digits and an optional fraction: -3.5 and
                ' 12 pass, while .5, 1e3 and "1 2" do not.
                If Not System.Text.RegularExpressions.Regex.IsMatch(numero, "^-?[0-9]+(\.[0-9]+)?$") Then Return Nothing
                partes.Add(numero)
            End If
            While pos < largo AndAlso Char.IsWhiteSpace(lista(pos))
                pos += 1
            End While
            ' After an item, only the end of the text or a comma may follow. A comma at the very
            ' end leads back to the empty check at the top of the loop, which returns Nothing.
            If pos >= largo Then Exit Do
            If lista(pos) <> ","c Then Return Nothing
            pos += 1
        Loop
        Return String.Join(", ", partes)
    End Function

    ''' <summary>
    ''' Returns True when the user's RWXD permission row for the COMERCIAL system and EMISDOCTO
    ''' component in the security schema has REEMITIR anywhere in Parametro, compared without regard
    ''' to case. Only the first row is examined, and no row gives False. Runs without the class
    ''' transaction.
    ''' </summary>
    Public Function LoadPermisoReemision(ByVal USUARIO As String, ByVal NomSeg As String) As Boolean
        Dim vSql As New VSQL
        Dim rdrPermiso As SqlDataReader
        Dim Permiso As Boolean
        Dim sql As String
        Dim sqlStr As New System.Text.StringBuilder


        vSql.Open(ParamGeneralesComercialERP.ConexionGL, Nothing)
        vSql.ClearParameter()
        sqlStr.Remove(0, sqlStr.Length)

        sql = " select * from $TSEGURIDAD$.seg_permiso where sistema ='COMERCIAL' and componente='EMISDOCTO' AND " & _
                "USR='$USER$' and EMPRESA='$EMPRESA$' and permisos='RWXD' "
        sql = Replace(sql, "$TSEGURIDAD$", "security")
        sql = Replace(sql, "'$USER$'", "@usuario")
        sql = Replace(sql, "$EMPRESA$", ParamGeneralesComercialERP.Empresa)

        sqlStr.Append(sql)
        vSql.tSql = sqlStr.ToString
        vSql.AddParameter("@usuario", If(USUARIO, ""))
        rdrPermiso = vSql.ExecuteSql()

        If rdrPermiso.Read Then
            Permiso = IIf(InStr(rdrPermiso("Parametro"), "REEMITIR", CompareMethod.Text) > 0, True, False)
            rdrPermiso.Close()
            rdrPermiso = Nothing
            Return Permiso
        Else
            rdrPermiso.Close()
            Return False

        End If
    End Function

End Class
