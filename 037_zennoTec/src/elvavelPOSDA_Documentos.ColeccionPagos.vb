' Fills payment objects, per-product auxiliary accounting slots and a tax-to-price-list map from
' the first table of a DataSet, converting each column with FuncGeneral.Sql2Vb. The three payment
' loaders share one pattern: row n of the table is written into item n of the caller's ColPago
' collection through the class-level Pago variable. The collection must therefore already hold at
' least as many items as there are rows. Two of them also match each payment's CodigoPago against
' the CondPagoCaja collection and copy that condition's settings. Option Compare Text makes every
' string comparison here case-insensitive, including codes, dates and tax names.
Option Compare Text
#Const DEBUG = True
Imports System.Data
Imports System.Data.SQLClient
Imports ElvavelGeneral
Imports elvavelCommonDataAccess.SqlDAfunciones
Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Loads the 20 auxiliary definition slots of a product from the row, gated by the flags of the
    ''' current document type, and optionally loads their values. Afterwards any slot whose
    ''' definition is zero has its value blanked.
    ''' </summary>
    Sub Set_ProdAuxContab(ByVal dr As DataRow, ByVal producto As brimeMex.brimeMex.IDocumentoD, ByVal LoadData As Boolean)
        Dim x As Integer
        ' When the document type has no auxiliary accounting, the product's arrays and values are
        ' left exactly as they were.
        If Not Curtipodocto.IsAuxContab Then Exit Sub
        ' Object(20) gives 21 slots, 0 to 20, and the loops only use 1 to 20. Fresh arrays discard
        ' any definitions from a previous call.
        producto.DefProd.Prod_Aux = New Object(20) {}
        producto.DefProd.Prod_Valor = New Object(20) {}

        With Curtipodocto
            For x = 1 To 20
                If .ProdAux(x) Then
                    ' The column name is built from the index, so x = 3 reads "Prod_Aux3". Slots
                    ' whose flag is off are not read and stay unset.
                    producto.DefProd.Prod_Aux(x) = FuncGeneral.Sql2Vb(dr("Prod_Aux" & Trim(x)), 20)
                End If
                If .ProdValor(x) Then
                    producto.DefProd.Prod_Valor(x) = FuncGeneral.Sql2Vb(dr("Prod_Valor" & Trim(x)), 20)
                End If
            Next
            ' Without LoadData, the existing Aux_Valor and Valor entries are kept, apart from the
            ' clearing below.
            If LoadData Then
                For x = 1 To 20
                    If .ProdAux(x) Then
                        producto.Aux_Valor(x) = FuncGeneral.Sql2Vb(dr("Aux_Valor" & Trim(x)), 8)
                    End If
                    If .ProdValor(x) Then
                        producto.Valor(x) = FuncGeneral.Sql2Vb(dr("Valor" & Trim(x)), 8)
                    End If
                Next
            End If
            ' Runs whether or not values were loaded, so a value never survives in a slot whose
            ' definition is zero.
            For x = 1 To 20
                If producto.DefProd.Prod_Aux(x) = 0 Then
                    producto.Aux_Valor(x) = ""
                End If
                If producto.DefProd.Prod_Valor(x) = 0 Then
                    producto.Valor(x) = ""
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Copies each stored payment row into the matching ColPago item, links it to its payment
    ''' condition, and then hands it to PosReadPagos.
    ''' </summary>
    Public Sub CargarColeccionPagos(ByVal ds As DataSet, _
                               ByRef ColPago As Collection, _
                               ByVal CondPagoCaja As Collection)

        Dim Dr As DataRow
        Dim dt As DataTable
        Dim i, n, x As Integer
        Dim disp(20) As Integer
        n = 2
        dt = ds.Tables(0)
        i = 1
        If dt.Rows.Count > 0 Then
            ' i is the 1-based position in ColPago that pairs with the current row.
            For Each Dr In dt.Rows
                ' Collection.Item raises an error when ColPago has fewer items than the table has
                ' rows.
                Pago = ColPago.Item(i)
                ' The flag stays True while the fields are assigned and is lowered just before
                ' PosReadPagos runs.
                Pago.swNoValidaPago = True
                Pago.Linea = FuncGeneral.Sql2Vb(Dr("Linea"), 20)
                Pago.CodigoPago = FuncGeneral.Sql2Vb(Dr("CodigoPago"), 8)
                Pago.Tipopago = FuncGeneral.Sql2Vb(Dr("TipoPago"), 8)
                Pago.FechaVcto = FuncGeneral.Sql2Vb(Dr("FechaVcto"), 7)
                Pago.Monto = FuncGeneral.Sql2Vb(Dr("Monto"), 5)
                Pago.MontoIngreso = FuncGeneral.Sql2Vb(Dr("MontoIngreso"), 5)
                Pago.TipoDoctoPago = FuncGeneral.Sql2Vb(Dr("TipoDoctoPago"), 8)
                Pago.NroDoctoPagoING = FuncGeneral.Sql2Vb(Dr("NroDoctoPago"), 8)
                Pago.Cuenta = FuncGeneral.Sql2Vb(Dr("Cuenta"), 8)
                Pago.Entidad = FuncGeneral.Sql2Vb(Dr("Entidad"), 8)
                Pago.NumAutoriza = FuncGeneral.Sql2Vb(Dr("NumAutoriza"), 8)
                Pago.CuentaPago = FuncGeneral.Sql2Vb(Dr("CuentaPago"), 8)
                Pago.PropietarioTarjeta = FuncGeneral.Sql2Vb(Dr("PropietarioTarjeta"), 8)
                Pago.FechaVctoTarjeta = FuncGeneral.Sql2Vb(Dr("FechaVctoTarjeta"), 8)
                ' A 1900-01-01 placeholder, in slash or dash form, is replaced by today's short
                ' date. Any other value is copied as read.
                Pago.FechaVctoDocto = IIf(FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7) = "01/01/1900" Or FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7) = "01-01-1900", Format(Now, "SHort Date"), FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7))
                Pago.RutComprador = FuncGeneral.Sql2Vb(Dr("RutComprador"), 8)
                Pago.RutGirador = FuncGeneral.Sql2Vb(Dr("RutGirador"), 8)
                Pago.MonedaPago = FuncGeneral.Sql2Vb(Dr("MonedaPago"), 8)
                Pago.Paridadpago = FuncGeneral.Sql2Vb(Dr("ParidadPago"), 5)
                Pago.MontoPago = FuncGeneral.Sql2Vb(Dr("MontoPago"), 5)
                Pago.ValorGenerico = FuncGeneral.Sql2Vb(Dr("ValorGenerico"), 8)
                ' A zero LineaTipo falls back to the row position, so the third row with LineaTipo
                ' 0 gets 3.
                If FuncGeneral.Sql2Vb(Dr("LineaTipo"), 20) = 0 Then
                    Pago.LineaTipo = i
                Else
                    Pago.LineaTipo = FuncGeneral.Sql2Vb(Dr("LineaTipo"), 20)
                End If
                ' Marks the payment as loaded rather than new, unlike CargarColeccionPagosPrevios.
                Pago.BNuevo = False

                ' Linear search in which the first condition with the same code wins, so duplicate
                ' codes later in CondPagoCaja are never used.
                For x = 1 To CondPagoCaja.Count
                    If Pago.CodigoPago = CondPagoCaja.Item(x).codigo Then
                        Pago.TabPago_Idx = x
                        Pago.TabPago_TipoDoctoPago = CondPagoCaja.Item(x).TipoDoctoPago
                        Pago.TabPago_CuentaDeclaracion = CondPagoCaja.Item(x).CuentaDeclaracion
                        Pago.TabPago_CuentaPago = CondPagoCaja.Item(x).CuentaPago
                        Exit For
                    End If
                Next x
                ' An unmatched code is only logged. The TabPago fields and CkeckCredito keep
                ' whatever the item already held.
                If Pago.TabPago_Idx = 0 Then
                    Debug.Print("Condición de pago " & Pago.CodigoPago & " no encontrada")
                End If
                If Pago.TabPago_Idx <> 0 Then
                    Pago.CkeckCredito = CondPagoCaja.Item(Pago.TabPago_Idx).credito
                End If
                i = i + 1
                Pago.swNoValidaPago = False
                PosReadPagos(Pago)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same row-to-item mapping as CargarColeccionPagos, but without the payment-condition lookup.
    ''' </summary>
    Public Sub CargarColeccionPagosPendientes(ByVal ds As DataSet, _
                               ByRef ColPago As Collection)

        Dim Dr As DataRow
        Dim dt As DataTable
        Dim i, n As Integer
        Dim disp(20) As Integer
        n = 2
        dt = ds.Tables(0)
        i = 1
        If dt.Rows.Count > 0 Then
            For Each Dr In dt.Rows
                Pago = ColPago.Item(i)
                Pago.swNoValidaPago = True
                Pago.Linea = FuncGeneral.Sql2Vb(Dr("Linea"), 20)
                Pago.CodigoPago = FuncGeneral.Sql2Vb(Dr("CodigoPago"), 8)
                Pago.Tipopago = FuncGeneral.Sql2Vb(Dr("TipoPago"), 8)
                Pago.FechaVcto = FuncGeneral.Sql2Vb(Dr("FechaVcto"), 7)
                Pago.Monto = FuncGeneral.Sql2Vb(Dr("Monto"), 5)
                Pago.MontoIngreso = FuncGeneral.Sql2Vb(Dr("MontoIngreso"), 5)
                Pago.TipoDoctoPago = FuncGeneral.Sql2Vb(Dr("TipoDoctoPago"), 8)
                Pago.NroDoctoPagoING = FuncGeneral.Sql2Vb(Dr("NroDoctoPago"), 8)
                Pago.Cuenta = FuncGeneral.Sql2Vb(Dr("Cuenta"), 8)
                Pago.Entidad = FuncGeneral.Sql2Vb(Dr("Entidad"), 8)
                Pago.NumAutoriza = FuncGeneral.Sql2Vb(Dr("NumAutoriza"), 8)
                Pago.CuentaPago = FuncGeneral.Sql2Vb(Dr("CuentaPago"), 8)
                Pago.PropietarioTarjeta = FuncGeneral.Sql2Vb(Dr("PropietarioTarjeta"), 8)
                Pago.FechaVctoTarjeta = FuncGeneral.Sql2Vb(Dr("FechaVctoTarjeta"), 8)
                ' Both placeholder forms are normalised to "01/01/1900" rather than today's date,
                ' so a pending payment keeps its placeholder.
                Pago.FechaVctoDocto = IIf(FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7) = "01/01/1900" Or FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7) = "01-01-1900", "01/01/1900", FuncGeneral.Sql2Vb(Dr("FechaVctoDocto"), 7))
                Pago.RutComprador = FuncGeneral.Sql2Vb(Dr("RutComprador"), 8)
                Pago.RutGirador = FuncGeneral.Sql2Vb(Dr("RutGirador"), 8)
                Pago.MonedaPago = FuncGeneral.Sql2Vb(Dr("MonedaPago"), 8)
                Pago.Paridadpago = FuncGeneral.Sql2Vb(Dr("ParidadPago"), 5)
                Pago.MontoPago = FuncGeneral.Sql2Vb(Dr("MontoPago"), 5)
                Pago.ValorGenerico = FuncGeneral.Sql2Vb(Dr("ValorGenerico"), 8)
                If FuncGeneral.Sql2Vb(Dr("LineaTipo"), 20) = 0 Then
                    Pago.LineaTipo = i
                Else
                    Pago.LineaTipo = FuncGeneral.Sql2Vb(Dr("LineaTipo"), 20)
                End If
                Pago.BNuevo = False
                i = i + 1
                Pago.swNoValidaPago = False
                PosReadPagos(Pago)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Prepares new payments from earlier rows. Only the code, due date and amount are copied, and
    ''' each item is linked to its payment condition.
    ''' </summary>
    Public Sub CargarColeccionPagosPrevios(ByVal ds As DataSet, _
                               ByRef ColPago As Collection, _
                               ByVal CondPagoCaja As Collection)

        Dim Dr As DataRow
        Dim dt As DataTable
        Dim i, n, x As Integer
        Dim disp(20) As Integer
        n = 2
        dt = ds.Tables(0)
        i = 1
        If dt.Rows.Count > 0 Then
            For Each Dr In dt.Rows
                Pago = ColPago.Item(i)
                Pago.CodigoPago = FuncGeneral.Sql2Vb(Dr("CodigoPago"), 8)
                Pago.FechaVcto = FuncGeneral.Sql2Vb(Dr("FechaVcto"), 7)
                ' The row's Monto column goes into MontoIngreso, not Monto.
                Pago.MontoIngreso = FuncGeneral.Sql2Vb(Dr("Monto"), 5)
                ' Items are flagged as new. Unlike the other loaders, swNoValidaPago is not
                ' touched and PosReadPagos is not called.
                Pago.BNuevo = True
                For x = 1 To CondPagoCaja.Count
                    If Pago.CodigoPago = CondPagoCaja.Item(x).codigo Then
                        Pago.TabPago_Idx = x
                        Pago.TabPago_TipoDoctoPago = CondPagoCaja.Item(x).TipoDoctoPago
                        Pago.TabPago_CuentaDeclaracion = CondPagoCaja.Item(x).CuentaDeclaracion
                        Pago.TabPago_CuentaPago = CondPagoCaja.Item(x).CuentaPago
                        Exit For
                    End If
                Next x
                If Pago.TabPago_Idx = 0 Then
                    Debug.Print("Condición de pago " & Pago.CodigoPago & " no encontrada")
                End If
                If Pago.TabPago_Idx <> 0 Then
                    Pago.CkeckCredito = CondPagoCaja.Item(Pago.TabPago_Idx).credito
                End If
                i = i + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each row, finds the tax among entries 1 to 20 of Tab_Imptos whose nombre matches the
    ''' row's price-list name. It stores that row's idLisprecio at the same index of Tab_ImptosLP.
    ''' </summary>
    Public Sub CargarColeccionImpuestosLP(ByVal ds As DataSet, _
                            ByRef Tab_ImptosLP As Object, Tab_Imptos As Object)

        Dim Dr As DataRow
        Dim dt As DataTable
        Dim i, n As Integer
        Dim disp(20) As Integer
        n = 2
        dt = ds.Tables(0)
        i = 1
        If dt.Rows.Count > 0 Then
            For Each Dr In dt.Rows
                ' This loop reuses i, so the earlier i = 1 has no effect here.
                For i = 1 To 20
                    ' Mid keeps the text from the tenth character on, so "123456789IVA" yields
                    ' "IVA".
                    Dim aux As String = Mid(FuncGeneral.Sql2Vb(Dr("Lisprecio"), 8), 10)
                    ' The first matching tax index takes the value. A later row with the same name
                    ' overwrites it.
                    If aux = Tab_Imptos(i).nombre Then
                        Tab_ImptosLP(i) = FuncGeneral.Sql2Vb(Dr("idLisprecio"), 20)
                        ' Slot 0 is set to 1 once any row matches. Rows with no match leave
                        ' Tab_ImptosLP unchanged.
                        Tab_ImptosLP(0) = 1L
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

End Class
