' Loads, edits, saves and deletes the company's payment-condition rows in table CondPagoIF, moving
' them between the database and the shared POS parameter object. LoadFormaPagoImpresora puts the
' query result in ReturnDS. CargarColeccionFormaPagoImp copies it into the ImpresoraFiscalCondpago
' collection and the grid table, and snapshots the loaded values. UpdateFormaPagoCaja and
' EliminarRegistroFormaPago write changes back. Every query runs on the shared Trans, and the
' field ParametroCondPago holds the current item that SysDoctoModif and PostRead read.
Option Compare Text
Imports ElvavelGeneral
Imports elvavelParamGeneralesComercialCE

Public Class ElvavelDA_paramGeneralesPOS

#Region "Declaraciones"

    Public ParamGeneralesComercialERP As elvavelParamGeneralesComercialCE.IParamGeneralComercial
    Public ParamGeneralesPOSERP As elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS
    Public ParametroCondPago As elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF
    ''' <summary>
    ''' Set by BeginTransaccion and reset to Nothing after commit or rollback, so CommitTransaccion
    ''' and RollbackTransaccion need a prior BeginTransaccion.
    ''' </summary>
    Private Trans As SqlClient.SqlTransaction
    Public ReturnDS As dataset
    ''' <summary>
    ''' Status codes returned by the functions: "0" means no rows, "1" means success and "2" means
    ''' error.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"
    Public FunGeneral As New ElvavelGeneral

#End Region
#Region "Transaccion"

    Public Sub BeginTransaccion(ByVal conexion As SqlClient.SqlConnection)
        Trans = conexion.BeginTransaction()
    End Sub
    Public Sub CommitTransaccion()
        Trans.Commit()
        Trans = Nothing
    End Sub
    Public Sub RollbackTransaccion()
        Trans.Rollback()
        Trans = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Returns ReturnOk when rows exist and ReturnVac for an empty table, both with the DataSet in
    ''' ReturnDS. It returns ReturnErr with ReturnDS set to Nothing when GetDataSet gives Nothing.
    ''' </summary>
    Public Function LoadFormaPagoImpresora() As Char
        Dim DbSql As New VSQL
        Dim tSql As String
        Dim strSQL As New Text.StringBuilder
        Dim ds As New DataSet

        DbSql.Open(ParamGeneralesPOSERP.ConexionGL, Trans)
        DbSql.ClearParameter()
        strSQL.Remove(0, strSQL.Length)

        tSql = "Select * from CondPagoIF where Empresa = @empresa "
        strSQL.Append(tSql)

        DbSql.tSql = strSQL.ToString
        DbSql.AddParameter("@empresa", FunGeneral.Vb2Sql(ParamGeneralesPOSERP.Empresa, 8))
        ds = DbSql.GetDataSet

        If Not IsNothing(ds) Then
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
    ''' For N rows, the collection must already hold N items. Item i is refilled, added again at the
    ''' end under its Formapago key, and the second loop then removes the first N positions.
    ''' Example: A,B becomes A,B,A,B and then A,B, now keyed.
    ''' </summary>
    Public Sub CargarColeccionFormaPagoImp(ByVal ds As DataSet)
        ParamGeneralesPOSERP.DtGrFormaPagoImp.Clear()
        Dim dRow As DataRow
        Dim dtFormaPago As DataTable
        Dim i As Integer
        Dim aItem As String()
        Dim CantidadFilas As Integer = 2


        dtFormaPago = ds.Tables(0)
        i = 1
        If dtFormaPago.Rows.Count > 0 Then
            For Each dRow In dtFormaPago.Rows
                ParametroCondPago = ParamGeneralesPOSERP.ImpresoraFiscalCondpago(i)
                ParametroCondPago.Formapago = CStr(FunGeneral.Sql2Vb(dRow("FormaPago").ToString, 8))
                ParametroCondPago.Descripcion = CStr(FunGeneral.Sql2Vb(dRow("Descripcion").ToString, 8))
                ParametroCondPago.CodAsignado = CDbl(FunGeneral.Sql2Vb(dRow("CodigoAsignado").ToString, 8))
                ' With Option Compare Text, a lowercase "s" also counts as "S" here.
                ParametroCondPago.Efectivo = CType(IIf(dRow("Efectivo").ToString = "S", True, False), Boolean)
                ParametroCondPago.Nuevo = False
                ParametroCondPago.CondPagoFiscal = CType(IIf(dRow("PagoFiscal").ToString = "S", True, False), Boolean)

                ParamGeneralesPOSERP.ImpresoraFiscalCondpago.Add(ParametroCondPago, ParametroCondPago.Formapago)
                ' Snapshotting right after loading makes SysDoctoModif report no change until the
                ' user edits the item.
                PostRead()


                ' Five elements, indices 0 to 4, in the grid table's column order.
                aItem = New String(4) {}
                aItem(0) = ParametroCondPago.Formapago
                aItem(1) = ParametroCondPago.Descripcion
                aItem(2) = CStr(ParametroCondPago.CodAsignado)
                aItem(3) = CStr(ParametroCondPago.Efectivo)
                aItem(4) = CStr(ParametroCondPago.CondPagoFiscal)
                ParamGeneralesPOSERP.DtGrFormaPagoImp.Rows.Add(aItem)

                i = i + 1
            Next
            For i = 1 To dtFormaPago.Rows.Count()
                ParamGeneralesPOSERP.ImpresoraFiscalCondpago.Remove(1)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Items with an empty Formapago are skipped. New items whose code differs from the snapshot
    ''' get an INSERT. All other items get an UPDATE only when SysDoctoModif detects a change. The
    ''' first failed statement returns ReturnErr, and earlier statements stay in Trans for the
    ''' caller to roll back.
    ''' </summary>
    Function UpdateFormaPagoCaja(ByRef MsgErr As String) As Char
        Dim DbSql As New VSQL
        Dim Rd As SqlClient.SqlDataReader
        Dim tSql As String
        Dim strSQL As New Text.StringBuilder

        DbSql.Open(ParamGeneralesPOSERP.ConexionGL, Trans)
        DbSql.ClearParameter()

        ' The loop assigns the class field, not a local variable, so SysDoctoModif inspects this
        ' item.
        For Each ParametroCondPago In ParamGeneralesPOSERP.ImpresoraFiscalCondpago
            If ParametroCondPago.Formapago <> "" Then
                ' A new item whose code still equals its snapshot goes to the UPDATE branch.
                If ParametroCondPago.Nuevo And ParametroCondPago.Formapago <> ParametroCondPago.Save_FormaPago Then
                    tSql = " INSERT INTO CondPagoIF (Empresa , " & _
                                                "FormaPago, " & _
                                                "Descripcion, " & _
                                                "CodigoAsignado, " & _
                                                "Efectivo, " & _
                                                "PagoFiscal" & _
                            ") VALUES('$EMPRESA$','$FORMAPAGO$','$DESCRIPCION$','$CODIGOASIGNADO$', '$EFECTIVO$', '$PAGOFISCAL$' ) "
                Else
                    If SysDoctoModif() Then
                        ' The WHERE clause uses the saved code, so a renamed code updates the
                        ' original row.
                        tSql = " UPDATE CondPagoIF SET FormaPago = '$FORMAPAGO$', Descripcion = '$DESCRIPCION$', CodigoAsignado = '$CODIGOASIGNADO$', Efectivo = '$EFECTIVO$', PagoFiscal = '$PAGOFISCAL$'  where empresa='$EMPRESA$' and FormaPago='$SAVE_FORMAPAGO$' "
                    Else
                        tSql = ""
                    End If
                End If
                If tSql <> "" Then

                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append(tSql)
                    ' Values go into quoted literals. Booleans use a different Vb2Sql format code
                    ' than text and numbers.
                    strSQL.Replace("$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesPOSERP.Empresa, 8))
                    strSQL.Replace("$FORMAPAGO$", FunGeneral.Vb2Sql(ParametroCondPago.Formapago, 8))
                    strSQL.Replace("$SAVE_FORMAPAGO$", FunGeneral.Vb2Sql(ParametroCondPago.Save_FormaPago, 8))
                    strSQL.Replace("$DESCRIPCION$", FunGeneral.Vb2Sql(ParametroCondPago.Descripcion, 8))
                    strSQL.Replace("$CODIGOASIGNADO$", FunGeneral.Vb2Sql(ParametroCondPago.CodAsignado, 8))
                    strSQL.Replace("$EFECTIVO$", FunGeneral.Vb2Sql(ParametroCondPago.Efectivo, 11))
                    strSQL.Replace("$PAGOFISCAL$", FunGeneral.Vb2Sql(ParametroCondPago.CondPagoFiscal, 11))
                    DbSql.tSql = strSQL.ToString
                    Rd = DbSql.ExecuteSql(MsgErr)
                    ' A Nothing reader means the statement failed. MsgErr is passed ByRef to
                    ' ExecuteSql.
                    If IsNothing(Rd) Then Return ReturnErr
                    Rd.Close()
                End If
            End If
        Next
        Return ReturnOk
    End Function
    ''' <summary>
    ''' True when any of the five fields differs from its snapshot. CodAsignado is compared as a
    ''' number, so a saved "5" and a current 5 count as equal.
    ''' </summary>
    Private Function SysDoctoModif() As Boolean
        Return _
            (ParametroCondPago.Formapago <> ParametroCondPago.Save_FormaPago) Or _
            (ParametroCondPago.Descripcion <> ParametroCondPago.Save_Descripcion) Or _
            (ParametroCondPago.Efectivo <> ParametroCondPago.Save_Efectivo) Or _
            (ParametroCondPago.CondPagoFiscal <> ParametroCondPago.Save_CondPagoFiscal) Or _
            (ParametroCondPago.CodAsignado <> CDbl(ParametroCondPago.Save_CodAsignado))
    End Function
    ''' <summary>
    ''' Treats DelImpFormaPago as a queue, always taking item 1 and removing it after its DELETE. N
    ''' passes therefore empty the list. On failure the failed item and the items after it stay
    ''' queued. Msgerr is ByVal, so the message does not reach the caller.
    ''' </summary>
    Public Function EliminarRegistroFormaPago(ByVal Msgerr As String) As Char
        Dim i As Integer
        Dim DbSql As New VSQL
        Dim Rd As SqlClient.SqlDataReader
        Dim tSql As String
        Dim strSQL As New Text.StringBuilder
        DbSql.Open(ParamGeneralesPOSERP.ConexionGL, Trans)
        DbSql.ClearParameter()


        If ParamGeneralesPOSERP.DelImpFormaPago.Count > 0 Then
            For i = 1 To ParamGeneralesPOSERP.DelImpFormaPago.Count
                ParametroCondPago = CType(ParamGeneralesPOSERP.DelImpFormaPago(1), elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF)

                tSql = " DELETE CondPagoIF " & _
                        "WHERE EMPRESA = '$EMPRESA$' and " & _
                        "FormaPago = '$FORMAPAGO$' " & _
                      " "
                strSQL.Remove(0, strSQL.Length)
                strSQL.Append(tSql)
                strSQL.Replace("$EMPRESA$", FunGeneral.Vb2Sql(ParamGeneralesPOSERP.Empresa, 8))
                ' Deletes by the code as loaded, not by any edited value.
                strSQL.Replace("$FORMAPAGO$", FunGeneral.Vb2Sql(ParametroCondPago.Save_FormaPago, 8))

                DbSql.tSql = strSQL.ToString
                Rd = DbSql.ExecuteSql(Msgerr)
                If IsNothing(Rd) Then Return ReturnErr
                ParamGeneralesPOSERP.DelImpFormaPago.Remove(1)
                Rd.Close()
            Next
        End If
        Return ReturnOk
    End Function
    ''' <summary>
    ''' Snapshots the current item into the Save_ fields. CodAsignado is stored as a string, which
    ''' is why SysDoctoModif converts it back with CDbl.
    ''' </summary>
    Private Sub PostRead()
        ParametroCondPago.Save_FormaPago = ParametroCondPago.Formapago
        ParametroCondPago.Save_Descripcion = ParametroCondPago.Descripcion
        ParametroCondPago.Save_CodAsignado = CStr(ParametroCondPago.CodAsignado)
        ParametroCondPago.Save_Efectivo = ParametroCondPago.Efectivo
        ParametroCondPago.Save_CondPagoFiscal = ParametroCondPago.CondPagoFiscal

    End Sub

    ''' <summary>
    ''' Marks each item whose code differs from its snapshot as new and queues it in
    ''' DelImpFormaPago. EliminarRegistroFormaPago then deletes the row under the old code, and
    ''' UpdateFormaPagoCaja inserts it under the new one. To do this, it must run before both of
    ''' them.
    ''' </summary>
    Private Sub EstructuracionFormaPagoImp()
        For Each ParametroCondPago In ParamGeneralesPOSERP.ImpresoraFiscalCondpago
            If ParametroCondPago.Formapago <> ParametroCondPago.Save_FormaPago Then
                ' Only items with a non-Nothing code are queued.
                If Not IsNothing(ParametroCondPago.Formapago) Then
                    ParametroCondPago.Nuevo = True
                    ParamGeneralesPOSERP.DelImpFormaPago.Add(ParametroCondPago)
                End If
            End If
        Next
    End Sub
End Class
